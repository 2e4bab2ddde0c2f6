' Shows PLC variables that the PLC names at run time as a tree (C1FlexGrid) next to a table view
' (C1TrueDBGrid), and writes edits back over ADS. When the PLC raises <struct>.Request, adsUpdate
' reads the variable, context-menu and message-box lists and acknowledges the request. The next
' tmrRefresh tick turns each listed symbol into an XML file in menuPath, tagged with custom
' document properties. showWatch rebuilds the tree from those files: table-shaped datasets become
' one row each, and other XML becomes nested variable rows. Each tick then polls the visible leaf
' rows, binds the selected table through setNewGridSource, and copies fresh values from the raw
' dataset (dsr) into the displayed one (ds); edits and popup-menu choices go to the PLC.
Imports ProjNetMain
Imports DSOFile
Imports System.ComponentModel

''' <summary>
''' Docks itself into the panel handed to the constructor and polls through tmrRefresh; the owner
''' must call Close to stop the timer, save the grid layout and release the ADS object.
''' </summary>
Public Class clsShowPLCVars

    ''' <summary>
    ''' '#'-separated symbol list read from &lt;struct&gt;.PLCVars in adsUpdate. A non-empty value
    ''' tells the next tick to regenerate the files in menuPath; the tick clears it afterwards
    ''' together with sContextMenu and sMsgBox.
    ''' </summary>
    Private jobdata As String
    ''' <summary>
    ''' sContextMenu and sMsgBox are '#'-separated in step with jobdata: entry n belongs to symbol n
    ''' and holds that symbol's ':'-separated popup texts or confirmation texts.
    ''' </summary>
    Private sContextMenu As String
    Private sMsgBox As String
    ''' <summary>
    ''' Prefix for the Request, PLCVars, ContextMenu, ContextMsgBox and PopUp symbols; when it is
    ''' empty, the request registration, the list reads and the popup writes are all skipped.
    ''' </summary>
    Private PLCStruct As String

    ''' <summary>
    ''' Raises refreshFormAfterEdit, which rebuilds the tree; it is also handed to clsGridRes for
    ''' each bound table.
    ''' </summary>
    Private WithEvents resF As clsFormRes
    ''' <summary>
    ''' Layout resource of the currently bound table; replaced in setNewGridSource and saved in
    ''' Close.
    ''' </summary>
    Private gres As clsGridRes
    ''' <summary>
    ''' Set whenever the panel, the tree columns or the bound table change; resizeGrid repositions
    ''' the grid only while it is set, and then clears it.
    ''' </summary>
    Private flagResize As Boolean
    ''' <summary>
    ''' Resource name, taken in this order from the setting name, the PLC structure name, the form
    ''' resource's name and the form's name, whichever is first non-empty.
    ''' </summary>
    Private ResNAME As String
    ''' <summary>
    ''' Subdirectory handed to clsGridRes; "System" when the constructor gets an empty one.
    ''' </summary>
    Private AppResNAME As String
    Private WithEvents fMain As Form
    Private WithEvents cPanel As Panel
    Private flexGridStyle As C1.Win.C1FlexGrid.CellStyle
    ''' <summary>
    ''' ADS resource that is closed before a new table is bound; the constructor replaces this
    ''' default with the PLC structure name + "ReadGridData".
    ''' </summary>
    Private ResNameReadGridData As String = "AdsReadGridData"

    ''' <summary>
    ''' Node whose table must be read again from the PLC; set by gridUpdate and consumed by the
    ''' tick, which keeps it only while a read of the shown table returns non-zero.
    ''' </summary>
    Private cGridUpdate As clsRowNodeData
    ''' <summary>
    ''' File of the dataset currently bound to the grid; clearing it forces the next selection to
    ''' rebind even when the file name is unchanged.
    ''' </summary>
    Private gridSourceFile As String
    ''' <summary>
    ''' gridSourceCN is the node bound to the grid, used by the grid events; currentCN is the node
    ''' of the selected tree row, used by the popup menu. They differ while a leaf row is selected.
    ''' </summary>
    Private gridSourceCN As clsRowNodeData
    Private currentCN As clsRowNodeData

    ''' <summary>
    ''' "firstRow#lastRow" of the grid window last synchronized by refreshChangedCells; setting it
    ''' to "" forces the next call to copy again.
    ''' </summary>
    Private gridRefreshStatus As String

    ''' <summary>
    ''' Wires the control into the panel and form, resolves the resource names and the menu
    ''' directory, opens ADS, registers for the PLC request flag and builds the first tree. Each
    ''' step has its own Try, so a failure in one does not stop the later ones.
    ''' </summary>
    Public Sub New(ByVal menuPfad As String, ByVal frm As Form, ByVal formResource As clsFormRes, ByVal container As Panel, ByVal subdirectory As String, ByVal settingname As String, ByVal PLCStructureName As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        menuPath = menuPfad
        ResNAME = settingname
        AppResNAME = subdirectory
        ' An empty subdirectory falls back to "System" for the grid layout resources.
        If AppResNAME = "" Then AppResNAME = "System"
        PLCStruct = PLCStructureName
        ResNameReadGridData = PLCStructureName + "ReadGridData"
        ' Example: settingname "" and PLCStructureName "Watch1" give ResNAME "Watch1" and the
        ' grid-read resource "Watch1ReadGridData".
        If ResNAME = "" Then ResNAME = PLCStruct

        resF = formResource
        fMain = frm
        jobdata = ""
        sContextMenu = ""
        sMsgBox = ""
        cPanel = container

        'Resource name from form resource
        Try
            ' Reached only when both settingname and PLCStructureName were empty.
            If ResNAME = "" Then
                If Not resF Is Nothing Then ResNAME = resF.resourceName
            End If
        Catch ex As Exception
        End Try

        'Resource name from form
        Try
            If ResNAME = "" Then
                If Not fMain Is Nothing Then ResNAME = fMain.Name
            End If
        Catch ex As Exception
        End Try

        ' Still empty only when all four name sources were empty.
        If ResNAME = "" Then
            app.msgBoxComm("Resourcename missing!")
        End If

        If cPanel Is Nothing Then
            app.msgBoxComm("Panel Container missing!")
        End If

        'Empty Image
        Try
            imEmpty = ImageList1.Images("EMPTY")
        Catch ex As Exception
        End Try

        ' Init Key Event 
        Try
            ' KeyPreview lets fMain_KeyDown see arrow and Tab keys before the focused grid does,
            ' so focus can be switched between tree and table.
            If Not fMain Is Nothing Then fMain.KeyPreview = True
        Catch ex As Exception
        End Try

        'Add Control to Panel
        Try

            ' The control fills the whole panel; resizeGrid later sizes the table grid from the
            ' panel's width and height.
            cPanel.Controls.Add(Me)
            Me.Dock = DockStyle.Fill
        Catch ex As Exception
        End Try

        'Resourcen Data
        Try
            ' app must exist before the menu path is resolved, because that step uses app.appPath.
            app = New clsAppData("ShowPLCVars")
            appPath = app.appPath
        Catch ex As Exception
        End Try

        ' Generate Menu Path
        Try
            ' A path that is not rooted is taken as relative to the application path, e.g. "Watch"
            ' becomes appPath + "\Watch". The directory is created because showWatch and the tick
            ' list its files.
            If menuPath <> "" Then
                If Not IO.Path.IsPathRooted(menuPath) Then
                    menuPath = app.appPath() + "\" + menuPath
                End If
                If Not System.IO.Directory.Exists(menuPath) Then System.IO.Directory.CreateDirectory(menuPath)
            Else
                app.msgBoxComm("Menupath Empty !")
            End If
        Catch ex As Exception
            app.msgBoxComm(ex, "Error Generate MenuPath !")
        End Try

        'Init ADS
        Try
            ' One ADS object serves the request registration, every symbol read and write, and the
            ' XML and dataset generation; Close releases it.
            cAds = New clsADS("", 0, "ShowPlcVars", False)
        Catch ex As Exception
        End Try

        'Preview PLC 
        Try
            ' Registers adsUpdate with user handle 1 for <struct>.Request; adsUpdate acts only on
            ' that handle and only on a True value.
            If PLCStruct <> "" Then
                'ADS Connect Data:Request --> ADS Write Server Client Alloc for Grid
                cAds.addConnect(PLCStruct + ".Request", PLCStruct, 1, ResNAME, AddressOf adsUpdate)
            End If
        Catch ex As Exception
        End Try

        'Init Grid PLC Data
        Try
            ' Builds the tree from the files already in menuPath, so the list written last is
            ' shown before the PLC sends a new one.
            showWatch()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Stops the timer first, so that no tick runs against the ADS object while it is being closed
    ''' and released; then saves the layout and closes ADS.
    ''' </summary>
    Public Overloads Sub Close()

        'Stop Timer
        Try
            tmrRefresh.Enabled = False
        Catch ex As Exception
        End Try

        'Save Resources
        Try
            ' Saves the layout of the table that is currently bound.
            If Not gres Is Nothing Then gres.Save()
        Catch ex As Exception
        End Try

        'Close ADS 
        Try
            If Not cAds Is Nothing Then
                cAds.close()
                cAds = Nothing
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Request handshake: when the PLC sets Request (handle 1, value True), the three lists are
    ''' read into the fields and Request is written back to False. The rebuild itself is left to the
    ''' next tick. Returns 0 in every case.
    ''' </summary>
    Private Function adsUpdate(ByVal usrHdl As Integer, ByVal data As Object) As Integer

        Try
            'listen from Link
            If usrHdl = 1 Then
                If CBool(data) Then
                    jobdata = ""
                    sContextMenu = ""
                    sMsgBox = ""

                    'Read Link from PLC
                    If PLCStruct <> "" Then
                        ' If this read leaves jobdata empty, the tick does nothing for this
                        ' request.
                        cAds.ReadFromPLC(PLCStruct + ".PLCVars", jobdata)
                        cAds.ReadFromPLC(PLCStruct + ".ContextMenu", sContextMenu)
                        cAds.ReadFromPLC(PLCStruct + ".ContextMsgBox", sMsgBox)
                        ' Writing False back acknowledges the request, so the PLC can raise it
                        ' again for the next list.
                        cAds.WriteToPLC(PLCStruct + ".Request", False)
                    End If
                End If
            End If

        Catch ex As Exception
            app.msgBoxComm(ex, "Error clsShowPLCVars adsUpdate:" + PLCStruct)
        End Try

        Return 0

    End Function

    ''' <summary>
    ''' Records the node whose table must be read again; the next tick does the read after checking
    ''' that this table is still the one shown. Returns 0.
    ''' </summary>
    Private Function gridUpdate(ByVal usrHdl As Object, ByVal data As Object) As Integer
        Try
            cGridUpdate = usrHdl
        Catch ex As Exception
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Resets the tree grid to a single header row, sets its behaviour and font, and registers the
    ''' named cell styles; showWatch calls it before each rebuild.
    ''' </summary>
    Private Sub initFlex()
        Try
            Try
                ' flexFontSize drives the font, the header row height and the tree indent below;
                ' 10 is used if the assignment fails.
                flexFontSize = 12
            Catch ex As Exception
                flexFontSize = 10
            End Try

            ' Drops every tree row except the header, so each rebuild starts empty.
            flex.Rows.Count = 1
            flex.Rows.Fixed = 1
            flex.Cols.Count = 2
            ' Column 0 is fixed and carries the tree; column 1 shows values, or the grid icon for
            ' table rows.
            flex.Cols.Fixed = 1
            ' Editing stays off while rows are built; showWatch turns it on at the end.
            flex.AllowEditing = False
            flex.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Columns
            flex.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.MultiColumn
            flex.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Spill
            flex.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
            flex.AllowDelete = False
            flex.AllowAddNew = False
            flex.ExtendLastCol = True

            flex(0, 0) = ""
            flex(0, 1) = "Value"

            flex.Styles.EmptyArea.BackColor = Color.White

            flex.Font = New Font(flex.Font.FontFamily.Name, flexFontSize)
            flex.Rows(0).HeightDisplay = getRowHeight(flexFontSize)

            ' The indent grows with the font: size 12 gives 22 per tree level.
            flex.Tree.Indent = flexFontSize + 10

            With flex.Styles.Fixed
            End With

            With flex.Styles.Fixed
                .Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Vertical
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                .WordWrap = True
                .Trimming = StringTrimming.Word
                .TextEffect = C1.Win.C1FlexGrid.TextEffectEnum.Flat
                .TextDirection = C1.Win.C1FlexGrid.TextDirectionEnum.Normal
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                .BackColor = Color.FromArgb(255, 244, 244, 244)
                .ForeColor = Color.Black
                .Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.Raised
                .Font = New Font(flex.Font.FontFamily, flexFontSize, FontStyle.Bold)
            End With

            With flex.Styles.Normal
            End With

            'Normal
            With flex.Styles.Add("mGridData", flex.Styles.Normal)
                .Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Vertical
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                .WordWrap = True
                .Trimming = StringTrimming.Word
                .TextEffect = C1.Win.C1FlexGrid.TextEffectEnum.Flat
                .TextDirection = C1.Win.C1FlexGrid.TextDirectionEnum.Normal
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                .BackColor = Color.White
                .ForeColor = Color.Black
                .Font = New Font(flex.Font.FontFamily, flexFontSize)
            End With

            'Normal
            With flex.Styles.Add("mGridNode", flex.Styles.Normal)
                .Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Vertical
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                .WordWrap = True
                .Trimming = StringTrimming.Word
                .TextEffect = C1.Win.C1FlexGrid.TextEffectEnum.Flat
                .TextDirection = C1.Win.C1FlexGrid.TextDirectionEnum.Normal
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                .BackColor = Color.AliceBlue
                .ForeColor = Color.Black
                .Font = New Font(flex.Font.FontFamily, flexFontSize, FontStyle.Bold)
            End With

            'Empty Data
            With flex.Styles.Add("EmptyData", flex.Styles.Normal)
                .Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Vertical
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                .WordWrap = True
                .Trimming = StringTrimming.Word
                .TextEffect = C1.Win.C1FlexGrid.TextEffectEnum.Flat
                .TextDirection = C1.Win.C1FlexGrid.TextDirectionEnum.Normal
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                .BackColor = Color.Lavender
                .ForeColor = Color.Black
                .Font = New Font(flex.Font.FontFamily, flexFontSize)
            End With

            'Head
            With flex.Styles.Add("Head", flex.Styles.Normal)
                .Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Vertical
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                .WordWrap = True
                .Trimming = StringTrimming.Word
                .TextEffect = C1.Win.C1FlexGrid.TextEffectEnum.Flat
                .TextDirection = C1.Win.C1FlexGrid.TextDirectionEnum.Normal
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                .BackColor = Color.Cyan
                .ForeColor = Color.Black
                .Font = New Font(flex.Font.FontFamily, flexFontSize, FontStyle.Bold)
            End With

            'Data
            With flex.Styles.Add("Data", flex.Styles.Normal)
                .Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Vertical
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                .WordWrap = True
                .Trimming = StringTrimming.Word
                .TextEffect = C1.Win.C1FlexGrid.TextEffectEnum.Flat
                .TextDirection = C1.Win.C1FlexGrid.TextDirectionEnum.Normal
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                .BackColor = Color.White
                .ForeColor = Color.Black
                .Font = New Font(flex.Font.FontFamily, flexFontSize)
            End With

            'Node
            With flex.Styles.Add("Node", flex.Styles.Normal)
                .WordWrap = True
                .Trimming = StringTrimming.Word
                .TextEffect = C1.Win.C1FlexGrid.TextEffectEnum.Flat
                .TextDirection = C1.Win.C1FlexGrid.TextDirectionEnum.Normal
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                .BackColor = Color.LightBlue
                .ForeColor = Color.DarkSlateBlue
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
                .Font = New Font(flex.Font.FontFamily, flexFontSize, FontStyle.Bold)
            End With

            'Node Selected
            With flex.Styles.Add("SelStyle", flex.Styles.Normal)
                .WordWrap = True
                .Trimming = StringTrimming.Word
                .TextEffect = C1.Win.C1FlexGrid.TextEffectEnum.Flat
                .TextDirection = C1.Win.C1FlexGrid.TextDirectionEnum.Normal
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                .BackColor = Color.Turquoise
                .ForeColor = Color.DarkSlateBlue
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
                .Font = New Font(flex.Font.FontFamily, flexFontSize, FontStyle.Bold)
            End With

            ' Column 0 draws the tree, and Spill lets a node caption run on into an empty column
            ' 1.
            flex.Tree.Column = 0
            flex.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.CompleteLeaf
            flex.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Spill
            flex.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
            flex.Rows.Count = 1
            flex.Cols(0).Style = flex.Styles("Node")
            ' Column 0 uses the node look by default and column 1 the lavender empty-data look,
            ' until cells are styled individually.
            flex.Cols(1).Style = flex.Styles("EmptyData")
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds the tree from every file in menuPath. A file whose DataSet has the table shape
    ''' becomes one level-0 row whose column-1 user data is a clsRowNodeData carrying that DataSet;
    ''' any other file is loaded as XML and expanded by GetXMLData. Returns 1 in every case.
    ''' </summary>
    Friend Function showWatch() As Long
        showWatch = 1
        Try
            ' Everything is hidden and disabled while rows are rebuilt; gridSourceFile is cleared
            ' so the next selection rebinds, even if a file of the same name was regenerated.
            grid.Visible = False
            Me.Cursor = Cursors.WaitCursor
            flex.Cursor = Cursors.WaitCursor
            flex.Enabled = False
            flex.Visible = False
            gridSourceFile = ""
            Try
                initFlex()
            Catch ex As Exception
            End Try

            Dim ds As DataSet
            ' Each file is judged on its own: a read failure or a DataSet without tables sends
            ' that file down the XML path instead of stopping the list.
            Dim aryFiles() As String = IO.Directory.GetFiles(menuPath)
            If aryFiles.Length > 0 Then
                For Each file As String In aryFiles
                    ds = New DataSet("dataentry")
                    ds.Tables.Clear()
                    Dim bOk As Boolean = True
                    Try
                        ds.ReadXml(file)
                    Catch ex As Exception
                        bOk = False
                    End Try
                    If ds.Tables.Count = 0 Then bOk = False
                    If bOk Then
                        Dim dt As DataTable
                        ' Table shape: the last table has an "index" column, and every earlier
                        ' table has no element column other than "index" (hidden and attribute
                        ' columns ignored) and at most 2 rows. Example: MAIN(index) with 1 row
                        ' followed by ARR(index, speed) qualifies; an earlier table with a "speed"
                        ' column or with 3 rows does not.
                        dt = ds.Tables(ds.Tables.Count - 1)
                        If dt.Columns.Contains("index") Then
                            ' Walks the earlier tables from last to first and stops at the first
                            ' one that breaks the rule.
                            For i As Integer = ds.Tables.Count - 2 To 0 Step -1
                                dt = ds.Tables(i)
                                For Each col As DataColumn In dt.Columns
                                    If col.ColumnMapping = MappingType.Hidden Then Continue For
                                    If col.ColumnMapping = MappingType.Attribute Then Continue For
                                    If col.ColumnName <> "index" Then
                                        bOk = False
                                        Exit For
                                    End If
                                Next
                                If dt.Rows.Count > 2 Then
                                    bOk = False
                                    Exit For
                                End If
                                If Not bOk Then Exit For
                            Next
                        Else
                            bOk = False
                        End If
                    End If

                    If Not bOk Then
                        Dim xml As New Xml.XmlDocument
                        ' With no resolver, the XmlDocument does not fetch external entities or
                        ' DTDs that the file refers to.
                        xml.XmlResolver = Nothing
                        ' Flags and texts are reset for each file, so one file's settings do not
                        ' carry over into the next file's GetXMLData call.
                        AllowRefresh = True
                        AllowUpdate = True
                        sContext = ""
                        sMsg = ""

                        Dim sSett As String
                        Try
                            ' readFileProp leaves its argument unchanged when the property is
                            ' missing, so "1" is the default: a missing AllowUpdate gives
                            ' CBool("1") = True, and a stored "" keeps the preset True.
                            sSett = "1"
                            readFileProp(file, "AllowUpdate", sSett)
                            If sSett <> "" Then AllowUpdate = CBool(sSett)
                        Catch ex As Exception
                        End Try
                        Try
                            sSett = "1"
                            readFileProp(file, "AllowRefresh", sSett)
                            If sSett <> "" Then AllowRefresh = CBool(sSett)
                        Catch ex As Exception
                        End Try

                        Try
                            'Read Context Menu
                            readFileProp(file, "ContextMenu", sContext)
                        Catch ex As Exception
                            sContext = ""
                        End Try

                        Try
                            'Read Context MsgBox
                            readFileProp(file, "ContextMsgBox", sMsg)
                        Catch ex As Exception
                            sMsg = ""
                        End Try

                        Try
                            xml.Load(file)
                            ' The document's first child node is passed as root, at level 0.
                            GetXMLData(flex, xml.ChildNodes(0), 0, True)
                        Catch ex As Exception
                        End Try
                    Else
                        ' Table-shaped file: one level-0 row whose node data carries the DataSet,
                        ' the flags, the popup texts, the symbol, the file and the caption.
                        Dim iRow As Integer
                        iRow = flex.Rows.Count
                        flex.Rows.Add()
                        flex.Rows(iRow).IsNode = True
                        flex.Rows(iRow).Node.Level = 0

                        Dim cn As New clsRowNodeData
                        cn.ds = ds
                        cn.AllowUpdate = True
                        cn.AllowRefresh = True
                        Dim PLC As String
                        Dim contextMenu As String
                        Dim msgBox As String
                        PLC = ""
                        contextMenu = ""
                        msgBox = ""
                        readFileProp(file, "PLC", PLC)
                        ' PLC, ContextMenu and ContextMsgBox stay empty when the file has no such
                        ' property.
                        readFileProp(file, "ContextMenu", contextMenu)
                        readFileProp(file, "ContextMsgBox", msgBox)
                        cn.contextMenu = contextMenu
                        cn.msgBox = msgBox

                        Dim sSett As String
                        Try
                            ' A missing flag property leaves the "1" preset, so AllowUpdate and
                            ' AllowRefresh default to True.
                            sSett = "1"
                            readFileProp(file, "AllowUpdate", sSett)
                            If sSett <> "" Then cn.AllowUpdate = CBool(sSett)
                        Catch ex As Exception
                        End Try
                        Try
                            sSett = "1"
                            readFileProp(file, "AllowRefresh", sSett)
                            If sSett <> "" Then cn.AllowRefresh = CBool(sSett)
                        Catch ex As Exception
                        End Try

                        'default wenn leer
                        If PLC = "" Then
                            ' The tick names files "~counter~symbol.XML", so "~0~MAIN.arr.XML"
                            ' gives "~0~MAIN.arr", which splits into "", "0" and "MAIN.arr", and
                            ' PLC becomes "MAIN.arr". A name without exactly two '~' is used
                            ' whole.
                            PLC = System.IO.Path.GetFileNameWithoutExtension(file)
                            Dim tmp() As String = PLC.Split("~"c)
                            If tmp.Length = 3 Then PLC = tmp(0) + tmp(2)
                        End If

                        cn.plc = PLC
                        cn.file = file

                        ' The last table is the one bound to the grid as DataMember; its
                        ' upper-case name is also the key for the caption lookup.
                        cn.tab = ds.Tables(ds.Tables.Count - 1).TableName.ToUpper
                        Dim sCap As String = cn.tab
                        sCap = app.resStr(sCap, clsResourceKeys.menueText.ToString("PLCTree", sCap))

                        cn.caption = sCap
                        ' The node data sits in column 1 of the row; the tick, changeSel,
                        ' flex_AfterEdit and writePopUpToPlc all read it from there.
                        flex.SetUserData(iRow, 1, cn)
                        flex(iRow, 0) = sCap
                        ' The GRID image in column 1 marks rows that open the table view.
                        flex.SetCellImage(iRow, 1, ImageList1.Images("GRID"))

                    End If
                Next
            End If

            flex.AutoSizeCols()
            flex.AutoResize = True
            flex.Enabled = True
            ' Rows.Count includes the header, so the tree is shown only with at least two entries;
            ' with a single entry it stays hidden and resizeGrid gives the table grid the full
            ' panel.
            If flex.Rows.Count > 2 Then flex.Visible = True
            flex.Refresh()
            ' Editing is switched on now that rows exist; flex_AfterEdit decides for each row
            ' whether an edit is kept.
            flex.AllowEditing = True
            ' Collapses the tree to its top level.
            flex.Tree.Show(0)

            ' Makes the next resizeGrid place the grid for the new tree width.
            flagResize = True
            Me.Show()

            flex.Cursor = Cursors.Default
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            app.msgBoxComm(ex, "Error Show Watch")
        End Try
    End Function

    ''' <summary>
    ''' Each tick works in order: it turns a pending PLC list (jobdata) into watch files and
    ''' rebuilds the tree, refreshes the tree rows in view (leaf values, binding of the selected
    ''' table row), performs a pending table re-read (cGridUpdate), and synchronizes the visible
    ''' grid rows. Nothing is done while the control is hidden.
    ''' </summary>
    Private Sub tmrRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        Static lastErr As String = ""
        Static active_ As Boolean = False
        ' active_ is Static, so a tick that begins while another is still running returns at once;
        ' every later exit goes through exitSub, which clears the flag.
        If active_ Then Exit Sub
        active_ = True

        Dim kOrigLoadPath As String
        Try
            If Not Me.Visible Then GoTo exitSub
        Catch ex As Exception
        End Try

        Try
            If jobdata <> "" Then
                kOrigLoadPath = menuPath
                Try
                    Dim file As String
                    ' Every file in menuPath is deleted first, so symbols dropped from the new
                    ' list disappear from the tree; a file that cannot be deleted stays and is
                    ' shown again.
                    Dim Files() As String = IO.Directory.GetFiles(kOrigLoadPath)
                    For Each file In Files
                        Try
                            IO.File.Delete(file)
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                End Try

                'Generate Result Table
                Try
                    'put Data on Working - Table OrigLoad
                    Dim col As String
                    ' Example: jobdata "MAIN.arr:0:1#MAIN.x" gives two entries: "MAIN.arr" with
                    ' AllowUpdate "0" and AllowRefresh "1", and "MAIN.x" with both flags
                    ' defaulting to "1".
                    Dim arJobs() As String = jobdata.Split("#")
                    Dim arContext() As String = sContextMenu.Split("#")
                    Dim arMsg() As String = sMsgBox.Split("#")
                    Dim counter As Integer = 0
                    Dim sContext As String
                    Dim sMsg As String
                    For Each col In arJobs
                        Try
                            ' An entry beyond the end of sContextMenu or sMsgBox falls back to no
                            ' menu or no confirmation.
                            sContext = arContext(counter)
                        Catch ex As Exception
                            sContext = ""
                        End Try
                        Try
                            sMsg = arMsg(counter)
                        Catch ex As Exception
                            sMsg = ""
                        End Try
                        Dim ar() As String = col.Split(":")
                        col = ar(0)
                        ' jeder array in System.Xml.XmlElement
                        kOrigLoadPath = menuPath + "\~" + CStr(counter) + "~" + col + ".XML"
                        ' The symbol is written into the file first, because the custom properties
                        ' below are attached to that existing file.
                        cAds.writeSymbolToFile(col, kOrigLoadPath, "")

                        Try
                            If ar.Length > 1 Then
                                ' Only "1" or "0" is stored as given; an empty or any other value
                                ' becomes "1", so both flags default to on.
                                If ar(1) = "1" Or ar(1) = "0" Then
                                    writeFileProp(kOrigLoadPath, "AllowUpdate", ar(1))
                                Else
                                    writeFileProp(kOrigLoadPath, "AllowUpdate", "1")
                                End If
                            Else
                                writeFileProp(kOrigLoadPath, "AllowUpdate", "1")
                            End If

                            If ar.Length > 2 Then
                                If ar(2) = "1" Or ar(2) = "0" Then
                                    writeFileProp(kOrigLoadPath, "AllowRefresh", ar(2))
                                Else
                                    writeFileProp(kOrigLoadPath, "AllowRefresh", "1")
                                End If
                            Else
                                writeFileProp(kOrigLoadPath, "AllowRefresh", "1")
                            End If

                        Catch ex As Exception
                        End Try

                        writeFileProp(kOrigLoadPath, "ContextMenu", sContext)
                        writeFileProp(kOrigLoadPath, "ContextMsgBox", sMsg)
                        ' PLC stores the bare symbol, so showWatch does not need to derive it from
                        ' the file name.
                        writeFileProp(kOrigLoadPath, "PLC", col)
                        counter += 1
                    Next
                Catch ex As Exception
                End Try

                Try
                    ' The tree is rebuilt from the new files before the lists are cleared.
                    showWatch()
                Catch ex As Exception
                End Try

                'Reset Vars
                jobdata = ""
                sContextMenu = ""
                sMsgBox = ""
            End If

        Catch ex As Exception
        End Try

        Try

            'Alle Elemente bis nach unten nicht sichtbar sind berühcksichtigen
            Dim kRow As Integer
            Dim rcol As C1.Win.C1FlexGrid.Column
            Dim cn As clsRowNodeData
            Dim plc As String
            Dim value As String
            Dim erg As Long
            Dim topRow, bottomRow As Integer
            ' Only rows between TopRow and BottomRow are polled, so values outside the view are
            ' not read; TopRow -1 skips the rest of the tick, including the table re-read.
            topRow = flex.TopRow
            bottomRow = flex.BottomRow
            If topRow = -1 Then GoTo exitSub

            'Refresh Visible Rows
            For kRow = topRow To bottomRow

                'Not Visible Rows
                If Not flex.Rows(kRow).IsVisible Then Continue For

                rcol = flex.Cols(1)
                cn = flex.GetUserData(kRow, rcol.Index)

                If Not cn Is Nothing Then

                    'No Grid PLC Refresh Data
                    If cn.ds Is Nothing Then
                        'if focusrow
                        If kRow = flex.RowSel Then grid.Visible = False

                        ' The symbol is resolved once from the row's node through getVarName and
                        ' stored back in the row's user data, so later ticks reuse it.
                        plc = cn.plc
                        If plc = "" Then
                            plc = getVarName(cn.node, "")
                            cn.plc = plc
                            flex.SetUserData(kRow, rcol.Index, cn)
                        End If

                        value = ""
                        ' Values are read only while the tree is visible; with AllowRefresh off,
                        ' no read is made and the cell is set to the empty value.
                        If flex.Visible Then
                            If cn.AllowRefresh Then erg = cAds.ReadFromPLC(plc, value)
                            flex.Rows(kRow).Item(rcol.Index) = value
                        End If
                        'with Grid PLC Refresh Data
                    Else

                        'Actual Grid Row ---------------------------------
                        If kRow = flex.RowSel Then

                            Dim err As String = ""
                            Try
                                ' A table row is bound only when it is the selected row and its
                                ' file differs from the bound one, so repeated ticks do not rebind
                                ' the same table.
                                If cn.file <> gridSourceFile Then
                                    setNewGridSource(cn)
                                End If
                                grid.Visible = True
                            Catch ex As Exception
                            End Try

                            'Kopf Formating
                            Try
                                resizeGrid()
                            Catch ex As Exception
                            End Try

                        End If 'ak Row
                    End If 'ds

                    'No Grid
                Else
                    'if focusrow
                    If kRow = flex.RowSel Then grid.Visible = False
                End If 'cn

            Next 'next
        Catch ex As Exception
        End Try

        Try
            'muss immer refreshed werden
            If Not cGridUpdate Is Nothing Then
                If grid.Visible Then
                    If grid.DataMember = cGridUpdate.tab Then
                        'KeyValue Plc-Click
                        If cGridUpdate.AllowUpdate Then
                            If cAds.writeSymbolToDataSet(cGridUpdate.plc, cGridUpdate.dsr) = 0 Then
                                ' Clearing the status makes the refreshChangedCells call below
                                ' copy the fresh dsr values into the displayed rows.
                                gridRefreshStatus = ""
                                cGridUpdate = Nothing
                            End If
                        Else
                            cGridUpdate = Nothing
                        End If
                    Else
                        cGridUpdate = Nothing
                    End If
                Else
                    cGridUpdate = Nothing
                End If
            End If
        Catch ex As Exception
            ' lastErr is Static, so the same exception text is reported once instead of on every
            ' tick.
            If lastErr <> ex.ToString Then
                lastErr = ex.ToString
                app.msgBoxComm(ex, "Error Refresh!")
            End If
        End Try

        'Grid Changed Values
        Try
            refreshChangedCells()
        Catch ex As Exception
        End Try

exitSub:
        active_ = False
    End Sub

    ''' <summary>
    ''' Places the table grid next to the tree column when the tree is visible, or over the whole
    ''' panel when it is not, always at full panel height. Example: a panel 800 wide, column 1
    ''' starting at 150 and column 0 147 wide give Left 153 and Width 650. Does nothing until
    ''' flagResize is set again.
    ''' </summary>
    Private Sub resizeGrid()
        Try
            If Not flagResize Then Exit Sub
            If flex.Visible Then
                grid.Left = flex.Cols(1).Left + 3
                grid.Width = cPanel.Width - flex.Cols(0).Width - 3
            Else
                grid.Left = 0
                grid.Width = cPanel.Width
            End If
            grid.Top = 0
            grid.Height = cPanel.Height
            flagResize = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Binds cn's table to the grid. It releases the previous ADS grid resource and layout
    ''' resource, reads the symbol into cn.dsr, copies that into cn.ds and binds ds with the last
    ''' table as DataMember. It then sets column visibility, order, colour callbacks and locking.
    ''' cn.dsr holds the raw PLC image and cn.ds the displayed copy; refreshChangedCells and
    ''' grid_AfterColEdit keep the two in step.
    ''' </summary>
    Private Sub setNewGridSource(ByVal cn As clsRowNodeData)
        Try
            cAds.close(ResNameReadGridData)
        Catch ex As Exception
        End Try

        Try
            'Close Actual Resource
            Try
                If Not gres Is Nothing Then
                    gres.close()
                    gres = Nothing
                End If
            Catch ex As Exception
            End Try

            'Redefine Grid
            flagResize = True
            grid.Enabled = False

            grid.FetchRowStyles = False
            ' ds is replaced by a copy of dsr only on a 0 result; otherwise the grid binds
            ' whatever ds already holds, on the first selection the DataSet loaded from the file.
            If cAds.writeSymbolToDataSet(cn.plc, cn.dsr) = 0 Then
                cn.ds = New DataSet
                cn.ds = cn.dsr.Copy
            End If
            ' Both nodes point to cn; gridSourceCN stays on it for the grid events, while
            ' currentCN moves with the tree selection.
            gridSourceCN = cn
            currentCN = cn
            grid.DataSource = cn.ds
            grid.DataMember = cn.tab
            grid.Caption = cn.caption
            gridSourceFile = cn.file
            ' Clearing the status makes the next refreshChangedCells copy at once.
            gridRefreshStatus = ""

            Dim icol As Integer
            Dim indexCol As Integer
            Dim cCol As String
            Dim cGridCol As C1.Win.C1TrueDBGrid.C1DisplayColumn
            Try
                icol = 0
                indexCol = 0
                For Each cGridCol In grid.Splits.Item(0).DisplayColumns
                    cGridCol.FetchStyle = False
                    cCol = cGridCol.DataColumn.DataField.ToUpper
                    If cCol = "INDEX" Then
                        indexCol = icol
                    End If
                    ' Columns whose name contains "_ID" or ends with "BACKCOLOR" are hidden; the
                    ' BACKCOLOR columns hold the colour codes that the style callbacks read.
                    If cCol.Contains("_ID") Then
                        cGridCol.Visible = False
                    End If
                    If cCol.EndsWith("BACKCOLOR") Then
                        cGridCol.Visible = False
                    End If
                    cGridCol.AutoSize()
                    icol += 1
                Next
                ' The "index" column is moved to the front unless it is already first (indexCol
                ' 0).
                If indexCol > 0 Then
                    Dim cGridCol2 As C1.Win.C1TrueDBGrid.C1DisplayColumn = grid.Splits.Item(0).DisplayColumns("index")
                    grid.Splits.Item(0).DisplayColumns.RemoveAt(indexCol)
                    cGridCol2.Visible = True
                    grid.Splits.Item(0).DisplayColumns.Insert(0, cGridCol2)
                End If
            Catch ex As Exception
            End Try

            Try
                'Resourcen Data
                gres = New clsGridRes(resF, fMain, grid, ResNAME + "-" + cn.tab, AppResNAME, True, True)
                Try
                    ' Column flags are applied again after clsGridRes is created, this time also
                    ' locking the index column and turning on the colour callbacks.
                    For Each cGridCol In grid.Splits.Item(0).DisplayColumns
                        cCol = cGridCol.DataColumn.DataField.ToUpper
                        If cCol = "INDEX" Then
                            cGridCol.Visible = True
                            cGridCol.Locked = True
                            indexCol = icol
                        End If

                        If cCol.Contains("_ID") Then
                            cGridCol.Visible = False
                        End If

                        If cCol.EndsWith("BACKCOLOR") Then
                            cGridCol.Visible = False
                            ' A ROWBACKCOLOR column switches on grid_FetchRowStyle for every row.
                            If cCol = "ROWBACKCOLOR" Then
                                grid.FetchRowStyles = True
                            End If

                            If cCol.EndsWith("CELLBACKCOLOR") Then
                                ' Removes the 13-character "CELLBACKCOLOR" suffix to find the
                                ' coloured column: "SPEEDCELLBACKCOLOR" turns on FetchStyle for
                                ' "SPEED"; a column that is not found is ignored.
                                cCol = cCol.Substring(0, cCol.Length - 13)
                                Try
                                    grid.Splits.Item(0).DisplayColumns.Item(cCol).FetchStyle = True
                                Catch ex As Exception

                                End Try
                            End If

                        End If
                        ' Every column is locked when the node's AllowUpdate is off and unlocked
                        ' when it is on; this is the last setting applied to each column.
                        cGridCol.Locked = Not cn.AllowUpdate
                        icol += 1
                    Next
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try

            grid.Enabled = True
            grid.Visible = True

        Catch ex As Exception
        End Try

        Try
            If cn.AllowRefresh Then
            Else
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes an edited tree value to the PLC. Only rows whose node has no table (leaf variable
    ''' rows) keep the edit; on table rows or rows without node data, the cell is emptied and the
    ''' edit cancelled. The symbol is resolved and cached as in the tick; with AllowUpdate off, the
    ''' edit stays in the cell but nothing is written.
    ''' </summary>
    Private Sub flex_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flex.AfterEdit
        Try
            Dim bCancel As Boolean = True
            Dim cn As clsRowNodeData
            Dim plc, value As String
            Dim erg As Long
            cn = flex.GetUserData(e.Row, e.Col)
            If Not cn Is Nothing Then
                plc = cn.plc
                If cn.tab = "" Then
                    'Save Values

                    'default wenn leer
                    If plc = "" Then
                        plc = getVarName(cn.node, "")
                        cn.plc = plc
                        flex.SetUserData(e.Row, e.Col, cn)
                    End If

                    'KeyValue Plc-Click
                    value = flex.Item(e.Row, e.Col).ToString

                    If cn.AllowUpdate Then erg = cAds.WriteToPLC(plc, value)
                    bCancel = False
                End If
            End If

            If bCancel Then
                flex.Item(e.Row, e.Col) = ""
            End If
            e.Cancel = bCancel
        Catch ex As Exception
        End Try

    End Sub

    Private Sub flex_AfterResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flex.AfterResizeColumn
        flagResize = True
    End Sub

    Private Sub cPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPanel.Resize
        flagResize = True
    End Sub

    Private Sub cPanel_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPanel.SizeChanged
        flagResize = True
    End Sub

    ''' <summary>
    ''' Asks for confirmation before a popup item is sent: the item's Tag holds the question, shown
    ''' in a system-modal OK/Cancel box. An empty Tag or any exception counts as OK, so only Cancel
    ''' stops the click.
    ''' </summary>
    Private Function doMsgBox(ByVal c) As Boolean

        doMsgBox = False
        Try
            Try
                Dim msg As String = c.Tag
                Dim erg As MsgBoxResult
                If msg <> "" Then
                    erg = MsgBox(msg, MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal)
                Else
                    erg = MsgBoxResult.Ok
                End If
                If erg = MsgBoxResult.Ok Then
                    doMsgBox = True
                End If
            Catch ex As Exception
                doMsgBox = True
            End Try
        Catch ex As Exception
            doMsgBox = True
        End Try

    End Function

    ''' <summary>
    ''' All five popup items use the same handler pattern; writePopUpToPlc takes the item number
    ''' from the last character of the item's name.
    ''' </summary>
    Private Sub mnuPopUp1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUp1.Click
        Try
            'MsgBox
            If Not doMsgBox(sender) Then Exit Sub
        Catch ex As Exception
        End Try

        Try
            writePopUpToPlc(sender)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub mnuPopUp2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUp2.Click
        Try
            'MsgBox
            If Not doMsgBox(sender) Then Exit Sub
        Catch ex As Exception
        End Try

        Try
            writePopUpToPlc(sender)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub mnuPopUp3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUp3.Click
        Try
            'MsgBox
            If Not doMsgBox(sender) Then Exit Sub
        Catch ex As Exception
        End Try

        Try
            writePopUpToPlc(sender)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub mnuPopUp4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUp4.Click
        Try
            'MsgBox
            If Not doMsgBox(sender) Then Exit Sub
        Catch ex As Exception
        End Try

        Try
            writePopUpToPlc(sender)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub mnuPopUp5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUp5.Click
        Try
            'MsgBox
            If Not doMsgBox(sender) Then Exit Sub
        Catch ex As Exception
        End Try

        Try
            writePopUpToPlc(sender)
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Tells the PLC which popup item was chosen and where, by writing column name, table, column,
    ''' row and item number into &lt;struct&gt;.PopUp. A visible table grid takes precedence and
    ''' supplies its current column field, column and row. Otherwise a visible tree supplies the
    ''' row's symbol, with column and row 0. Nothing is written when PLCStruct is empty.
    ''' </summary>
    Private Sub writePopUpToPlc(ByVal sender As Object)
        Try
            Dim err As String
            Dim errno As Integer = 0
            Dim errMsg As String
            Dim c As Short
            Dim r As Short
            Dim n As Short
            Dim s As String
            ' Example: a sender named "mnuPopUp3" gives "3", so Nr is 3.
            s = sender.name
            s = s.Substring(s.Length - 1)
            n = CInt(s)
            Dim cn As clsRowNodeData
            Dim plc As String
            Dim value As Object
            Dim erg As Long
            Dim Percent As String
            Dim Col As String

            If grid.Visible Then
                c = grid.Col
                r = grid.Row
                Col = grid.Splits.Item(0).DisplayColumns.Item(grid.Col).DataColumn.DataField
                ' The table name comes from the node of the current tree row.
                cn = flex.GetUserData(flex.Row, 1)
                If Not cn Is Nothing Then
                    If PLCStruct <> "" Then
                        cAds.WriteToPLC(PLCStruct + ".PopUp.ColumnName", Col)
                        cAds.WriteToPLC(PLCStruct + ".PopUp.Table", cn.tab)
                        cAds.WriteToPLC(PLCStruct + ".PopUp.Column", c)
                        cAds.WriteToPLC(PLCStruct + ".PopUp.Row", r)
                        cAds.WriteToPLC(PLCStruct + ".PopUp.Nr", n)
                    End If
                Else
                    app.msgBoxComm("Wrong Selection (grid) !")
                End If
            ElseIf flex.Visible Then
                cn = flex.GetUserData(flex.Row, 1)
                If Not cn Is Nothing Then
                    plc = cn.plc
                    If plc = "" Then
                        plc = getVarName(cn.node, "")
                    End If
                    If PLCStruct <> "" Then
                        cAds.WriteToPLC(PLCStruct + ".PopUp.ColumnName", plc)
                        cAds.WriteToPLC(PLCStruct + ".PopUp.Table", cn.tab)
                        cAds.WriteToPLC(PLCStruct + ".PopUp.Column", 0)
                        cAds.WriteToPLC(PLCStruct + ".PopUp.Row", 0)
                        cAds.WriteToPLC(PLCStruct + ".PopUp.Nr", n)
                    End If
                Else
                    app.msgBoxComm("Wrong Selection (flex) !")
                End If
            Else
                app.msgBoxComm("Wrong Selection !")
            End If
        Catch ex As Exception
            app.msgBoxComm(ex, "Error PopUp")
        End Try

    End Sub

    ''' <summary>
    ''' Commits a table-cell edit and writes it to the PLC. The new value is copied from ds into dsr
    ''' at the same row and column, so that refreshChangedCells, which copies dsr into ds where they
    ''' differ, does not restore the old value. The Static active_ flag ignores calls that arrive
    ''' while one is still running.
    ''' </summary>
    Private Sub grid_AfterColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.AfterColEdit
        Static active_ As Boolean = False
        Try
            If active_ Then Exit Sub
        Catch ex As Exception
        End Try
        active_ = True
        Try
            grid.UpdateData()
            grid.Update()

            Dim value As String
            Dim Col As String

            Col = grid.Splits.Item(0).DisplayColumns.Item(grid.Col).DataColumn.DataField
            ' grid.Row is used directly as the position in the bound table, so the edit goes to
            ' the table row with the same number.
            value = gridSourceCN.ds.Tables(gridSourceCN.tab).Rows(grid.Row).Item(Col).ToString
            gridSourceCN.dsr.Tables(gridSourceCN.tab).Rows(grid.Row).Item(Col) = value

            'backwardtranlation
            If gridSourceCN.AllowUpdate Then
                ' Written back only when the node allows updates; otherwise the change stays local
                ' in ds and dsr.
                getUpdateXMLFromDS(gridSourceCN.plc, gridSourceCN.ds, gridSourceCN.tab, grid.Row, Col, value)
            End If

        Catch ex As Exception
        End Try
        active_ = False
    End Sub

    ''' <summary>
    ''' Colours a cell from its companion column &lt;field&gt;CellBackColor. A non-zero code sets
    ''' the colour through app.getBackColor; zero falls back to the row's RowBackColor; zero there,
    ''' or a missing RowBackColor column (through the Catch), restores the default. Columns without
    ''' a companion keep their style.
    ''' </summary>
    Private Sub grid_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles grid.FetchCellStyle
        Try
            Dim c As Integer
            Dim ds As DataSet = gridSourceCN.ds
            If ds.Tables(gridSourceCN.tab).Columns.Contains(e.Column.DataColumn.DataField + "CellBackColor") Then
                c = grid.Item(e.Row, e.Column.DataColumn.DataField + "CellBackColor")
                If c <> 0 Then
                    e.CellStyle.ResetBackColor()
                    e.CellStyle.BackColor = app.getBackColor(c, e.CellStyle.BackColor)
                Else
                    c = grid.Item(e.Row, "RowBackColor")
                    If c <> 0 Then
                        e.CellStyle.ResetBackColor()
                        e.CellStyle.BackColor = app.getBackColor(c, e.CellStyle.BackColor)
                    Else
                        e.CellStyle.ResetBackColor()
                    End If
                End If
            Else
            End If
        Catch ex As Exception
            e.CellStyle.ResetBackColor()
        End Try
    End Sub

    ''' <summary>
    ''' Runs only while FetchRowStyles is on, which setNewGridSource sets when the table has a
    ''' ROWBACKCOLOR column; the row's code is converted by app.getBackColor.
    ''' </summary>
    Private Sub grid_FetchRowStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles grid.FetchRowStyle
        Try
            Dim c As Integer
            Dim ds As DataSet = gridSourceCN.ds
            If ds.Tables(gridSourceCN.tab).Columns.Contains("RowBackColor") Then
                c = grid.Item(e.Row, "RowBackColor")
                e.CellStyle.ResetBackColor()
                e.CellStyle.BackColor = app.getBackColor(c, e.CellStyle.BackColor)
            Else
            End If
        Catch ex As Exception
            e.CellStyle.ResetBackColor()
        End Try

    End Sub

    ''' <summary>
    ''' Moves focus between tree and table with the keyboard, which works because the constructor
    ''' sets KeyPreview. Right or Tab in the focused tree jumps to a visible grid; Tab in the
    ''' focused grid, or Left in its first column, jumps back to the tree. e.Handled is set only
    ''' when focus actually moved.
    ''' </summary>
    Private Sub fMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles fMain.KeyDown
        Try
            If e.KeyCode = Keys.Right Or e.KeyCode = Keys.Tab Then
                'project must be visible
                If flex.Visible Then
                    'project must have focus
                    If flex.Focused Then
                        'grid  must be visible
                        If grid.Visible Then
                            'grid must be focused
                            grid.Focus()
                            e.Handled = True
                        End If
                    Else
                        If e.KeyCode = Keys.Tab Then
                            'grid must be visible
                            If grid.Visible Then
                                'grid has focus
                                If grid.Focused Then
                                    If flex.Visible Then
                                        flex.Focus()
                                        e.Handled = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            End If

            If e.KeyCode = Keys.Left Then
                'project must be visible
                If grid.Visible Then
                    'its first Column
                    If grid.Col = 0 Then
                        If grid.Focused Then
                            If flex.Visible Then
                                flex.Focus()
                                e.Handled = True
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the PLC symbol of one grid cell from the chain of tables in ds, from the first
    ''' table up to tab, and writes val to it. Each earlier table adds its name, a bracketed index
    ''' when it has an "index" column, and a dot. Example: MAIN with one row of index 3, then ARR
    ''' without a primary key, Row 2 and Col "speed" give "MAIN[3].ARR[2].speed".
    ''' </summary>
    Public Sub getUpdateXMLFromDS(ByVal plc As String, ByVal ds As DataSet, ByVal tab As String, ByVal Row As Integer, ByVal Col As String, ByVal val As String)
        Try
            Dim iTab As Short
            Dim lastTab As Short
            Dim varName As String = ""
            lastTab = ds.Tables.IndexOf(tab)
            Dim dt As DataTable
            Dim index As String
            For iTab = 0 To lastTab
                ' A table named "Global." restarts the name as ".", so the next table is appended
                ' straight after the dot, e.g. ".MAIN".
                If ds.Tables(iTab).TableName = "Global." Then
                    varName = "."
                Else
                    dt = ds.Tables(iTab)
                    varName += dt.TableName
                    If iTab < lastTab Then
                        If dt.Columns.Contains("index") Then
                            index = ""
                            Try
                                ' With two rows, the index comes from the second row and the table
                                ' name is repeated: table A whose second row has index 5 adds
                                ' "A.A[5].".
                                If dt.Rows.Count = 2 Then
                                    index = CStr(dt.Rows(dt.Rows.Count - 1).Item("index"))
                                    varName = varName + "." + dt.TableName + "[" + index + "]"
                                Else
                                    index = CStr(dt.Rows(0).Item("index"))
                                    varName = varName + "[" + index + "]"
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                        varName += "."
                    End If
                    If iTab = lastTab Then
                        If dt.Columns.Contains("index") Then
                            ' For a last table with a primary key, the first row's index is added;
                            ' with exactly two rows, the second row's index and the column
                            ' complete the name and the write happens here, e.g. indexes 1 and 4
                            ' give "…ARR[1][4].speed".
                            If Not dt.PrimaryKey Is Nothing Then
                                If dt.PrimaryKey.Count > 0 Then
                                    index = CStr(dt.Rows(0).Item("index"))
                                    varName = varName + "[" + index + "]"
                                    If dt.Rows.Count = 2 Then
                                        index = CStr(dt.Rows(1).Item("index"))
                                        varName = varName + "[" + index + "]." + Col
                                        cAds.WriteToPLC(varName, val)
                                        Exit Sub
                                    End If
                                    ' With any other row count, the grid row is moved down by one
                                    ' before the final index is added: first-row index 1 and Row 3
                                    ' give "…ARR[1][2].Col".
                                    Row -= 1
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            varName = varName + "[" + CStr(Row) + "]." + Col
            cAds.WriteToPLC(varName, val)
        Catch ex As Exception
            app.msgBoxComm(ex, "Error update Value")
        End Try
    End Sub

    ''' <summary>
    ''' Copies values from the raw dataset dsr into the displayed dataset ds for the grid rows now
    ''' on screen, cell by cell and only where they differ. The pass is skipped when the visible
    ''' window equals the one handled last, so it runs again only after scrolling, resizing, or a
    ''' rebind or re-read that resets gridRefreshStatus.
    ''' </summary>
    Public Sub refreshChangedCells()
        Try
            If Not grid.Visible Then Exit Sub
            Dim lastRow As Integer = 0
            If grid.FirstRow > 0 Then lastRow = grid.FirstRow
            ' Example: FirstRow 10 and 5 visible rows give rows 10 to 14 and the status "10#14";
            ' with no visible rows, lastRow stays at FirstRow, or 0.
            If grid.VisibleRows > 0 Then lastRow = grid.FirstRow + grid.VisibleRows - 1
            Dim firstRow As Integer = grid.FirstRow
            Dim iCol As Short
            Dim dt, dtr As DataTable
            Dim dr, drr As DataRow
            Dim status As String = CStr(firstRow) + "#" + CStr(lastRow)
            If gridRefreshStatus = status Then Exit Sub
            gridRefreshStatus = status
            dt = gridSourceCN.ds.Tables(gridSourceCN.tab)
            dtr = gridSourceCN.dsr.Tables(gridSourceCN.tab)
            For kRow As Integer = firstRow To lastRow
                ' A window row beyond the end of the table ends the pass through the outer Try.
                dr = dt.Rows(kRow)
                drr = dtr.Rows(kRow)
                For iCol = 0 To dt.Columns.Count - 1
                    Try
                        ' A cell whose comparison or assignment throws is skipped; the rest of the
                        ' row is still copied.
                        If dr(iCol) <> drr(iCol) Then dr(iCol) = drr(iCol)
                    Catch ex As Exception
                    End Try
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Scrolling changes the visible window, so the rows now in view are synchronized at once
    ''' instead of on the next tick.
    ''' </summary>
    Private Sub grid_FirstRowChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.SplitEventArgs) Handles grid.FirstRowChange
        Try
            refreshChangedCells()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A new size changes the number of visible rows and with it the window handled by
    ''' refreshChangedCells.
    ''' </summary>
    Private Sub grid_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grid.SizeChanged
        Try
            refreshChangedCells()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub flex_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles flex.SelChange
        Try
            changeSel()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Restyles the selected tree row and decides what the right side shows. A row with a dataset
    ''' shows the table grid, rebinding only when its file differs from gridSourceFile; a leaf row
    ''' or a row without node data hides the grid. The tick makes the same decision on every pass
    ''' for the selected row.
    ''' </summary>
    Public Sub changeSel()
        Try
            Static lastRow As Integer = -1
            Dim selectRow As Integer
            Dim rcol As C1.Win.C1FlexGrid.Column
            Dim cn As clsRowNodeData

            'keine Spalten in flexGrid
            If flex.Cols.Count = 0 Then Exit Sub

            'not first Call 
            If lastRow >= 0 Then
                Try
                    ' lastRow is Static and remembers the previously highlighted row; if restyling
                    ' it throws, for example after the tree was rebuilt with fewer rows, it is
                    ' forgotten.
                    flex.SetCellStyle(lastRow, 0, "Node")
                Catch ex As Exception
                    lastRow = -1
                End Try
            End If

            'Do Standart
            selectRow = flex.RowSel
            If selectRow >= 0 Then

                'Focus setzen
                lastRow = selectRow
                flex.SetCellStyle(selectRow, 0, "SelStyle")

                rcol = flex.Cols(1)
                cn = flex.GetUserData(selectRow, rcol.Index)
                ' currentCN follows every selection, leaf rows included, so the popup shows the
                ' texts of the selected row.
                currentCN = cn

                If Not cn Is Nothing Then
                    If cn.ds Is Nothing Then
                        grid.Visible = False
                    Else
                        Try
                            If cn.file <> gridSourceFile Then
                                setNewGridSource(cn)
                            End If
                            grid.Visible = True
                        Catch ex As Exception
                        End Try

                        'Kopf Formating
                        Try
                            resizeGrid()
                        Catch ex As Exception
                        End Try

                    End If
                Else
                    'No Grid
                    grid.Visible = False
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads one custom document property of file into val through DSOFile. val keeps its value
    ''' when the property is absent, which is why callers preset a default. The result is 0 whenever
    ''' the file could be opened and closed, whether or not the property was found, and 1 after an
    ''' exception.
    ''' </summary>
    Public Function readFileProp(ByVal file As String, ByVal prop As String, ByRef val As String) As Long
        Dim errno As Long = 1
        Dim errMsg As String
        Dim props As OleDocumentProperties
        Dim i As Integer
        Dim x As CustomProperty

        Try
            props = New OleDocumentPropertiesClass

            props.Open(file, False, dsoFileOpenOptions.dsoOptionDefault)

            For i = 0 To props.CustomProperties.Count - 1
                x = props.CustomProperties.Item(i)
                If x.Name = prop Then
                    ' CStr turns the stored value into text; callers turn flags back into Booleans
                    ' with CBool.
                    val = CStr(x.Value)
                    errno = 0
                    Exit For
                End If
            Next i

            ' Close(False) writes nothing back to the file.
            props.Close(False)
            errno = 0
        Catch ex As Exception
        End Try

        Return (errno)
    End Function

    ''' <summary>
    ''' Sets a custom property of the file (added when missing) for readFileProp. Returns 0 when
    ''' the property was saved and 1 on an exception.
    ''' </summary>
    Public Function writeFileProp(ByVal file As String, ByVal prop As String, ByVal val As String) As Long
        Dim errno As Long = 1
        Dim props As OleDocumentProperties
        Dim i As Integer
        Dim found As Boolean = False

        Try
            props = New OleDocumentPropertiesClass

            props.Open(file, False, dsoFileOpenOptions.dsoOptionDefault)

            For i = 0 To props.CustomProperties.Count - 1
                If props.CustomProperties.Item(i).Name = prop Then
                    props.CustomProperties.Item(i).Value = val
                    found = True
                    Exit For
                End If
            Next i
            ' A missing property is added, so the first write to a freshly generated file creates
            ' it.
            If Not found Then props.CustomProperties.Add(prop, val)

            ' Close(True) saves the changed properties into the file.
            props.Close(True)
            errno = 0
        Catch ex As Exception
        End Try

        Return (errno)
    End Function

    ''' <summary>
    ''' Builds the five-item popup from currentCN: contextMenu and msgBox are ':'-separated in step,
    ''' and item n gets text n, with confirmation text n in its Tag for doMsgBox. Example:
    ''' contextMenu "Start:Stop" with msgBox ":Stop drive?" shows Start without and Stop with a
    ''' confirmation. Entries beyond the fifth are ignored.
    ''' </summary>
    Private Sub mnuPopUpContext_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuPopUpContext.Opening
        Try
            ' Defaults: item 1 shows the placeholder "----" and items 2 to 5 are hidden; with no
            ' node or an empty contextMenu, only the placeholder is offered.
            mnuPopUp1.Text = "----"
            mnuPopUp1.Visible = True
            mnuPopUp1.Tag = ""

            mnuPopUp2.Text = ""
            mnuPopUp2.Visible = False
            mnuPopUp2.Tag = ""

            mnuPopUp3.Text = ""
            mnuPopUp3.Visible = False
            mnuPopUp3.Tag = ""

            mnuPopUp4.Text = ""
            mnuPopUp4.Visible = False
            mnuPopUp4.Tag = ""

            mnuPopUp5.Text = ""
            mnuPopUp5.Visible = False
            mnuPopUp5.Tag = ""

            If Not currentCN Is Nothing Then
                Dim ar1() As String
                Dim ar2() As String

                Try
                    ar1 = currentCN.contextMenu.Split(":")
                    ar2 = currentCN.msgBox.Split(":")
                    If ar1(0).Trim <> "" Then
                        mnuPopUp1.Text = ar1(0)
                        mnuPopUp1.Visible = True
                        Try
                            mnuPopUp1.Tag = ar2(0)
                        Catch ex As Exception
                            mnuPopUp1.Tag = ""
                        End Try
                    Else
                        ' A blank first entry hides item 1 only when other entries exist, e.g.
                        ' ":Stop" shows just Stop.
                        If currentCN.contextMenu.Trim <> "" Then
                            mnuPopUp1.Visible = False
                        End If
                    End If

                    ' Items 2 to 5 keep their text even when it is blank, but become visible only
                    ' for non-blank text.
                    If ar1.GetUpperBound(0) >= 1 Then
                        mnuPopUp2.Text = ar1(1)
                        If ar1(1).Trim <> "" Then
                            mnuPopUp2.Visible = True
                        End If
                        Try
                            mnuPopUp2.Tag = ar2(1)
                        Catch ex As Exception
                            mnuPopUp2.Tag = ""
                        End Try
                    End If

                    If ar1.GetUpperBound(0) >= 2 Then
                        mnuPopUp3.Text = ar1(2)
                        If ar1(2).Trim <> "" Then
                            mnuPopUp3.Visible = True
                        End If
                        Try
                            mnuPopUp3.Tag = ar2(2)
                        Catch ex As Exception
                            mnuPopUp3.Tag = ""
                        End Try
                    End If

                    If ar1.GetUpperBound(0) >= 3 Then
                        mnuPopUp4.Text = ar1(3)
                        If ar1(3).Trim <> "" Then
                            mnuPopUp4.Visible = True
                        End If
                        Try
                            mnuPopUp4.Tag = ar2(3)
                        Catch ex As Exception
                            mnuPopUp4.Tag = ""
                        End Try
                    End If

                    If ar1.GetUpperBound(0) >= 4 Then
                        mnuPopUp5.Text = ar1(4)
                        If ar1(4).Trim <> "" Then
                            mnuPopUp5.Visible = True
                        End If
                        Try
                            mnuPopUp5.Tag = ar2(4)
                        Catch ex As Exception
                            mnuPopUp5.Tag = ""
                        End Try
                    End If
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub resF_refreshForm() Handles resF.refreshForm
        Try
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the tree from menuPath whenever the form resource reports an edit.
    ''' </summary>
    Private Sub resF_refreshFormAfterEdit() Handles resF.refreshFormAfterEdit
        Try
            showWatch()
        Catch ex As Exception
        End Try
    End Sub

End Class
