' Shows a tree of manual machine functions and lets the operator drive PLC bits and values from
' it. fillFlex builds the grid from colHand: each item's backslash-separated area becomes a chain
' of tree rows, and insMan places the item's clickable cells on the leaf row. Mouse events and
' function-key events from cFormRes call setBit, which writes to the PLC through cAds. Momentary
' items are queued in colSet and reset by clearBit on release. Every operated item is also
' remembered in colSetLeave, which ende resets when the form is left. A timer polls status
' variables and input values for the visible rows and recolours or refills the cells.
Imports C1.Win.C1FlexGrid

Class frmPlcMan
    ''' <summary>
    ''' Form helper that owns the function-key bar and the message line; its errLine, evUserFkt and
    ''' refreshFormAfterEdit events drive the handlers below.
    ''' </summary>
    Public WithEvents cFormRes As clsFormRes

    ''' <summary>
    ''' Height in pixels given to every tree row fillFlex adds.
    ''' </summary>
    Private flexManHeight As Integer = 32
    ''' <summary>
    ''' Non-latching items whose bit was set to True and must be written back to False by clearBit
    ''' when the key or mouse is released; no key is used, so one item can be queued more than once.
    ''' </summary>
    Private colSet As New Collection
    ''' <summary>
    ''' Operated hft items keyed by plcVar and plcOffset; clearBitLeave writes False to each of them
    ''' when the form is left.
    ''' </summary>
    Private colSetLeave As New Collection
    ''' <summary>
    ''' True once fillFlex has built the grid; reInit clears it so the next Activated or Shown
    ''' rebuilds it.
    ''' </summary>
    Private init As Boolean
    Private activeRow As Integer
    Private activeCol As Integer
    ''' <summary>
    ''' Set by fillFlex just before the grid is made visible, so flex_VisibleChanged applies the
    ''' initial tree level and collapsing exactly once per fill.
    ''' </summary>
    Private showTree As Boolean = True
    Private wWidth As Long = 0
    ''' <summary>
    ''' plcVar of the last bit toggled since the previous clearBit; stops a second toggle of the
    ''' same variable while the press is still active.
    ''' </summary>
    Private rastendSet As String = ""
    ''' <summary>
    ''' TopRow for which columns were last auto-sized; -1 forces the next timer tick to auto-size
    ''' again.
    ''' </summary>
    Private resizeGrid As Integer = -1

    ''' <summary>
    ''' How setBit treats an hft item: None follows the item's own rastend flag, Immediately always
    ''' sets the bit until release, Toggling always inverts it.
    ''' </summary>
    Private Enum enumSetBitArt
        None = 0
        Immediately = 1
        Toggling = 2
    End Enum

    ''' <summary>
    ''' Marks the grid as stale and hides the form; the rebuild happens in Activated or Shown, which
    ''' call fillFlex while init is False.
    ''' </summary>
    Friend Sub reInit()
        init = False
        Visible = False
    End Sub

    ''' <summary>
    ''' Runs each time the form gains focus: drops any remembered active cell, builds the grid if it
    ''' is stale, then focuses it and re-applies the row highlight through changeSel.
    ''' </summary>
    Private Sub frmPlcMan_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            activeCol = -1
            activeRow = -1
        Catch ex As Exception

        End Try
        Try
            If Not init Then Call fillFlex()
        Catch ex As Exception


        End Try
        Try
            flex.Focus()
            changeSel()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A user close is cancelled and turned into ende, so the form is only hidden and the PLC bits
    ''' are reset; any other close reason releases cFormRes and lets the form close.
    ''' </summary>
    Private Sub frmPLCMan_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = System.Windows.Forms.CloseReason.UserClosing Then
            e.Cancel = True
            Try
                Call ende()
            Catch ex As Exception

            End Try
            Exit Sub
        Else
            Try
                cFormRes.close()
                cFormRes = Nothing
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Escape leaves the form the same way as the close button, resetting the bits before hiding.
    ''' </summary>
    Private Sub frmPLCMan_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = System.Windows.Forms.Keys.Escape Then
                e.Handled = True
                Call ende()
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmPLCMan_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The helper is created here, so cFormRes is Nothing until Load has run; any handler
            ' reached earlier fails inside its Try and does nothing.
            cFormRes = New clsFormRes(Me, "PLCMan", "SystemRes", Panel1, Nothing, False, Nothing, "", True, 0)

            ' F12 and F5 report under the function name "SPS-HandTree" and are dispatched by
            ' resF_evUserFkt on the sub-function names given here.
            cFormRes.setFktButtonText(Keys.F12, 0, "", getImageDef("Ende", ""), "SPS-HandTree", "Ende", False)
            cFormRes.setFktButtonText(Keys.F5, 0, "", getImageDef("HFTSETBIT", ""), "SPS-HandTree", "setBit", True)

            ' Extra user functions for setting a bit either immediately or by toggling, regardless
            ' of the item's rastend flag.
            cFormRes.addUserFkt("SPS-HandTree", "setBitImmediately", True, Nothing)
            cFormRes.addUserFkt("SPS-HandTree", "setBitToggling", True, Nothing)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Builds the grid on first display in case Activated ran before it could be filled.
    ''' </summary>
    Private Sub frmPLCMan_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            If Not init Then Call fillFlex()
        Catch ex As Exception


        End Try

    End Sub

    Private Sub frmplcman_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try

        Catch ex As Exception

        End Try
    End Sub

    '**************************************** Resource
    Private Sub resF_errLine(ByVal e As clsFormRes.evErrLineArgs) Handles cFormRes.errLine
        ' Colours are applied in their own Try so a failure there still lets the message text be
        ' updated.
        Try
            lblSPS.BackColor = e.backColor
            lblSPS.ForeColor = e.foreColor
        Catch ex As Exception

        End Try
        Try
            ' With an area the line reads "area => text"; with no area and no text the label is
            ' hidden; with text only, the text is shown alone.
            If e.bereich <> "" Then
                lblSPS.Text = e.bereich & " => " & e.meldetext
                lblSPS.Visible = True
            Else
                If e.meldetext = "" Then
                    lblSPS.Visible = False
                Else
                    lblSPS.Text = e.meldetext
                    lblSPS.Visible = True
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Dispatches function-key events. Each setBit variant acts on the cell under the grid cursor
    ''' when the key goes down and calls clearBit when it comes back up, so a held key holds a
    ''' momentary bit True only for as long as it is pressed.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles cFormRes.evUserFkt
        Static errColl As New Collection

        Try
            If e.fktName = "SPS-HandTree" Then

                Select Case e.subFktName
                    Case "Ende"
                        If e.buttonUp Then
                            Call ende()
                        End If

                    ' "Show" is accepted but triggers no action here.
                    Case "Show"

                    Case "setBit"
                        If e.buttonUp Then
                            clearBit()
                        Else
                            Call setBit(flex.Col, flex.Row)
                        End If

                    Case "setBitImmediately"
                        If e.buttonUp Then
                            clearBit()
                        Else
                            Call setBit(flex.Col, flex.Row, enumSetBitArt.Immediately)
                        End If

                    Case "setBitToggling"
                        If e.buttonUp Then
                            clearBit()
                        Else
                            Call setBit(flex.Col, flex.Row, enumSetBitArt.Toggling)
                        End If

                End Select
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            Call ende()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Prepares grid behaviour and the named cell styles that fillFlex, insMan, changeSel and
    ''' updateFlexValues assign by name. Node images depend on manualTreeFontSize: 12 or more uses
    ''' "Plus"/"Minus", 10 or 11 uses "Plus10"/"Minus10", and below 10 no images are set. The grid
    ''' is left disabled and hidden; fillFlex enables and shows it when it is done.
    ''' </summary>
    Sub initFlex()
        Dim cStyle As C1.Win.C1FlexGrid.CellStyle
        Try
            flex.HighLight = HighLightEnum.WithFocus
            flex.KeyActionEnter = KeyActionEnum.None
            flex.KeyActionTab = KeyActionEnum.None
            flex.ShowCellLabels = True
            flex.ShowCursor = True
            flex.AllowSorting = AllowSortingEnum.None
            flex.Styles.EmptyArea.BackColor = Color.White
            ' Tree indent grows with the font, e.g. a font size of 12 gives an indent of 22.
            flex.Font = New Drawing.Font(flex.Font.FontFamily.Name, manualTreeFontSize)
            flex.Tree.Indent = manualTreeFontSize + 10
            If manualTreeFontSize >= 10 Then
                If manualTreeFontSize >= 12 Then
                    flex.Tree.NodeImageCollapsed = fRefresh.imgCtrl.Images("Plus")
                    flex.Tree.NodeImageExpanded = fRefresh.imgCtrl.Images("Minus")
                Else
                    flex.Tree.NodeImageCollapsed = fRefresh.imgCtrl.Images("Plus10")
                    flex.Tree.NodeImageExpanded = fRefresh.imgCtrl.Images("Minus10")
                End If
            Else
                Try
                    flex.Tree.NodeImageCollapsed = Nothing
                    flex.Tree.NodeImageExpanded = Nothing
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try

        Try
            ' One fixed header row, and columns 0 and 1 fixed: column 0 holds the tree captions
            ' and column 1 the full area path that fillFlex searches; data cells start at column
            ' 2.
            flex.Rows.Count = 1
            flex.Rows.Fixed = 1
            flex.Cols.Count = 3
            flex.Cols.Fixed = 2

            flex.AllowEditing = False
            flex.AllowResizing = AllowResizingEnum.None
            flex.AllowDelete = False
            flex.AllowAddNew = False
            flex.ExtendLastCol = False
            flex.Cols.MinSize = 100

            ' formatDef
            ' Level0
            cStyle = flex.Styles.Normal
            ' Level0 styles inner tree nodes and Level1 the leaf nodes that carry data cells.
            cStyle = flex.Styles.Add("Level0", flex.Styles.Normal)
            With cStyle
                .Font = New Drawing.Font(.Font.FontFamily.Name, manualTreeFontSize)
                .Border.Direction = BorderDirEnum.Vertical
                .WordWrap = True
                .Trimming = StringTrimming.EllipsisCharacter
                .TextEffect = TextEffectEnum.None
                .TextDirection = TextDirectionEnum.Horizontal
                .TextAlign = TextAlignEnum.LeftTop
                .BackColor = Color.AntiqueWhite
                .ForeColor = Color.Black
            End With

            cStyle = flex.Styles.Add("Level1", flex.Styles.Normal)
            With cStyle
                .Font = New Drawing.Font(.Font.FontFamily.Name, manualTreeFontSize)
                .Border.Direction = BorderDirEnum.Vertical
                .WordWrap = True
                .Trimming = StringTrimming.EllipsisCharacter
                .TextEffect = TextEffectEnum.None
                .TextDirection = TextDirectionEnum.Horizontal
                .TextAlign = TextAlignEnum.LeftTop
                .BackColor = Color.AliceBlue
                .ForeColor = Color.Black
            End With


            ' Applied to the tree cell of the selected row by changeSel.
            cStyle = flex.Styles.Add("Select", flex.Styles.Normal)
            With cStyle
                .Font = New Drawing.Font(.Font.FontFamily.Name, manualTreeFontSize)
                .Border.Direction = BorderDirEnum.Vertical
                .WordWrap = True
                .Trimming = StringTrimming.EllipsisCharacter
                .TextEffect = TextEffectEnum.None
                .TextDirection = TextDirectionEnum.Horizontal
                .TextAlign = TextAlignEnum.LeftCenter
                .BackColor = Color.LightSkyBlue
                .ForeColor = Color.Black
            End With


            ' TabSelect
            cStyle = flex.Styles.Add("TabSelect", flex.Styles.Normal)
            With cStyle
                .Font = New Drawing.Font(.Font.FontFamily.Name, manualTreeFontSize)
                .Border.Direction = BorderDirEnum.Vertical
                .WordWrap = True
                .Trimming = StringTrimming.EllipsisCharacter
                .TextEffect = TextEffectEnum.None
                .TextDirection = TextDirectionEnum.Horizontal
                .TextAlign = TextAlignEnum.LeftCenter
                .BackColor = Color.Salmon
                .ForeColor = Color.Black
            End With

            ' Data
            cStyle = flex.Styles.Add("Data", flex.Styles.Normal)
            With cStyle
                .Font = New Drawing.Font(.Font.FontFamily.Name, manualDataFontSize)
                .WordWrap = True
                .Trimming = StringTrimming.EllipsisCharacter
                .TextEffect = TextEffectEnum.None
                .BackColor = Color.WhiteSmoke
                .ForeColor = Color.Black
                .ImageAlign = ImageAlignEnum.Scale
                .Border.Direction = BorderDirEnum.Both
                .Border.Width = 10
                .Border.Style = BorderStyleEnum.Raised
                .Border.Color = Color.Blue
                .TextDirection = TextDirectionEnum.Horizontal
                .TextAlign = TextAlignEnum.CenterCenter
            End With
            cStyle = flex.Styles.Add("DataStat", flex.Styles.Normal)
            With cStyle
                .Font = New Drawing.Font(.Font.FontFamily.Name, manualDataFontSize)
                .WordWrap = True
                .Trimming = StringTrimming.EllipsisCharacter
                .TextEffect = TextEffectEnum.None
                .BackColor = Color.Orange
                .ForeColor = Color.Black
                .ImageAlign = ImageAlignEnum.Scale
                .Border.Direction = BorderDirEnum.Both
                .Border.Width = 10
                .Border.Style = BorderStyleEnum.Raised
                .Border.Color = Color.Blue
                .TextDirection = TextDirectionEnum.Horizontal
                .TextAlign = TextAlignEnum.CenterCenter
            End With

            cStyle = flex.Styles.Add("DataRastend", flex.Styles.Normal)
            With cStyle
                .Font = New Drawing.Font(.Font.FontFamily.Name, manualDataFontSize)
                .WordWrap = True
                .Trimming = StringTrimming.EllipsisCharacter
                .TextEffect = TextEffectEnum.None
                .BackColor = Color.LightGray
                .ForeColor = Color.Black
                .ImageAlign = ImageAlignEnum.Scale
                .Border.Direction = BorderDirEnum.Both
                .Border.Width = 10
                .Border.Style = BorderStyleEnum.Raised
                .Border.Color = Color.Blue
                .TextDirection = TextDirectionEnum.Horizontal
                .TextAlign = TextAlignEnum.CenterCenter
            End With

            cStyle = flex.Styles.Add("DataRastendStat", flex.Styles.Normal)
            With cStyle
                .Font = New Drawing.Font(.Font.FontFamily.Name, manualDataFontSize)
                .WordWrap = True
                .Trimming = StringTrimming.EllipsisCharacter
                .TextEffect = TextEffectEnum.None
                .BackColor = Color.Tomato
                .ForeColor = Color.Black
                .ImageAlign = ImageAlignEnum.Scale
                .Border.Direction = BorderDirEnum.Both
                .Border.Width = 10
                .Border.Style = BorderStyleEnum.Raised
                .Border.Color = Color.Blue
                .TextDirection = TextDirectionEnum.Horizontal
                .TextAlign = TextAlignEnum.CenterCenter
            End With


            ' DataInputDesc
            cStyle = flex.Styles.Add("DataInputDesc", flex.Styles.Normal)
            With cStyle
                .Font = New Drawing.Font(.Font.FontFamily.Name, manualDataFontSize)
                .WordWrap = True
                .Trimming = StringTrimming.EllipsisCharacter
                .TextEffect = TextEffectEnum.None
                .BackColor = Color.SkyBlue
                .ForeColor = Color.Black
                .ImageAlign = ImageAlignEnum.Scale
                .Border.Direction = BorderDirEnum.Both
                .Border.Width = 10
                .Border.Style = BorderStyleEnum.Raised
                .Border.Color = Color.Blue
                .TextDirection = TextDirectionEnum.Horizontal
                .TextAlign = TextAlignEnum.RightCenter
            End With

            ' DataInput
            cStyle = flex.Styles.Add("DataInput", flex.Styles.Normal)
            With cStyle
                .Font = New Drawing.Font(.Font.FontFamily.Name, manualDataFontSize)
                .WordWrap = True
                .Trimming = StringTrimming.EllipsisCharacter
                .TextEffect = TextEffectEnum.None
                .BackColor = Color.White
                .ForeColor = Color.Black
                .ImageAlign = ImageAlignEnum.Scale
                .Border.Direction = BorderDirEnum.Both
                .Border.Width = 10
                .Border.Style = BorderStyleEnum.Raised
                .Border.Color = Color.Blue
                .TextDirection = TextDirectionEnum.Horizontal
                .TextAlign = TextAlignEnum.LeftCenter
            End With
            cStyle = flex.Styles.Add("EmptyData", flex.Styles.Normal)
            With cStyle
                .Font = New Drawing.Font(.Font.FontFamily.Name, manualDataFontSize)
                .WordWrap = True
                .Trimming = StringTrimming.EllipsisCharacter
                .TextEffect = TextEffectEnum.None
                .BackColor = Color.White
                .ForeColor = Color.Black
                .ImageAlign = ImageAlignEnum.Scale
                .Border.Direction = BorderDirEnum.Both
                .Border.Width = 10
                .Border.Style = BorderStyleEnum.Raised
                .Border.Color = Color.Blue
                .TextDirection = TextDirectionEnum.Horizontal
                .TextAlign = TextAlignEnum.CenterCenter
            End With

            flex.Tree.Column = 0
            flex.Tree.Style = TreeStyleFlags.Lines Or TreeStyleFlags.Symbols Or
                TreeStyleFlags.ButtonBar Or TreeStyleFlags.Leaf

            ' Merging by node lets a node row's caption span empty neighbouring cells.
            flex.AllowMerging = AllowMergingEnum.Nodes

            ' Selection
            flex.SelectionMode = SelectionModeEnum.Cell

            flex.Enabled = False
            flex.Visible = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds one item's cells to a tree row. Each cell goes into the first column from 2 onward that
    ''' has no user data, and a new column is added when none is free; cells therefore stay packed
    ''' to the left, which updateFlexValues relies on. The main cell carries the item itself; an
    ''' optional input description and input cell carry clones of it with changed Type.
    ''' </summary>
    Private Sub insMan(Row As Integer, ByVal c As clsHandTreeData)

        Dim Caption As String = ""
        Dim inp1 As String = ""
        Dim Col As Integer
        Dim colMax As Integer
        Col = 2
        Try
            ' first col
            colMax = 0
            Dim leftCol As C1.Win.C1FlexGrid.Column

            ' Scan for the first free column; if every data column in the row is taken, colMax
            ' stays 0 and a column is appended below.
            For Col = 2 To flex.Cols.Count - 1
                Try
                    Dim cr As clsHandTreeData = Nothing
                    cr = flex.GetUserData(Row, Col)
                    If cr Is Nothing Then
                        colMax = Col
                        Exit For
                    End If
                Catch ex As Exception
                    cLog.msgBoxComm(ex, "Error ins ManVal!", True)
                End Try
            Next

            If colMax = 0 Then
                leftCol = flex.Cols.Add
                colMax = flex.Cols.Count - 1
            End If

            ' A caption of a single space is shown as is; any other caption is looked up as a cell
            ' text in the "System" resource.
            If c.Caption = " " Then
                flex(Row, colMax) = " "
            Else
                res.resName = "System"
                flex(Row, colMax) = res.resStr(c.Caption, clsResourceKeys.cellText)
            End If
            ' data Zelle einfügen


            If c.rastend Then
                flex.SetCellStyle(Row, colMax, "DataRastend")
            Else
                flex.SetCellStyle(Row, colMax, "Data")
            End If
            flex.SetUserData(Row, colMax, c)

        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error ins ManVal!", True)
        End Try

        ' first input Val description
        Try
            ' inp1 holds "variable#caption". For example "Var1#Speed" gives the input variable
            ' "Var1" and the caption "Speed", so the row gets the main cell, a "Speed:" label cell
            ' and an input cell bound to Var1. Without a "#" only the input cell is added.
            If c.inp1 <> "" Then
                Dim v As String() = c.inp1.Split("#")
                inp1 = v(0)
                If v.Count >= 2 Then
                    Try
                        Caption = v(1)
                    Catch ex As Exception

                    End Try
                End If


                Try
                    If Caption <> "" Then
                        colMax = 0
                        ' Col continues from the previous search: it either stopped at the column
                        ' just filled or ran past the last column before one was appended, so in
                        ' both cases the scan starts at the cell just written and lands on the
                        ' next free one.
                        For Col = Col To flex.Cols.Count - 1
                            Try
                                Dim cr As clsHandTreeData = Nothing
                                cr = flex.GetUserData(Row, Col)
                                If cr Is Nothing Then
                                    colMax = Col
                                    Exit For
                                End If
                            Catch ex As Exception
                                cLog.msgBoxComm(ex, "Error ins ManVal!", True)
                            End Try
                        Next
                        If colMax = 0 Then
                            flex.Cols.Add()
                            colMax = flex.Cols.Count - 1
                        End If
                        res.resName = "System"
                        flex(Row, colMax) = res.resStr(Caption, clsResourceKeys.cellText) & ":"
                        flex.SetCellStyle(Row, colMax, "DataInputDesc")
                        Dim cl As New clsHandTreeData
                        ' The label cell gets its own copy of the item typed inputText, so
                        ' clicking it does not operate the main item's bit.
                        cl = c.clone
                        cl.Type = clsHandTreeData.enHandTreeTypen.inputText
                        flex.SetUserData(Row, colMax, cl)
                    End If
                Catch ex As Exception
                    cLog.msgBoxComm(ex, "Error ins ManVal!", True)
                End Try


                Try
                    If inp1 <> "" Then
                        colMax = 0
                        ' data Zelle einfügen
                        For Col = Col To flex.Cols.Count - 1
                            Try
                                Dim cr As clsHandTreeData = Nothing
                                cr = flex.GetUserData(Row, Col)
                                If cr Is Nothing Then
                                    colMax = Col
                                    Exit For
                                End If
                            Catch ex As Exception
                                cLog.msgBoxComm(ex, "Error ins ManVal!", True)
                            End Try
                        Next
                        If colMax = 0 Then
                            flex.Cols.Add()
                            colMax = flex.Cols.Count - 1
                        End If
                        flex(Row, colMax) = " "
                        flex.SetCellStyle(Row, colMax, "DataInput")
                        Dim cl As New clsHandTreeData
                        cl = c.clone
                        ' The input cell's copy is retargeted to the input variable, and its
                        ' caption, combining item caption and input caption, becomes the prompt of
                        ' the input box in setBit.
                        cl.Type = clsHandTreeData.enHandTreeTypen.inputVal
                        cl.plcVar = inp1
                        cl.Caption = c.Caption & " " & Caption & ":"
                        flex.SetUserData(Row, colMax, cl)

                        flex.SetUserData(Row, colMax, cl)
                    End If
                Catch ex As Exception
                    cLog.msgBoxComm(ex, "Error ins ManVal!", True)
                End Try

            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error ins ManVal!", True)
        End Try


    End Sub

    ''' <summary>
    ''' Rebuilds the whole tree from colHand. Items the user may not see, or whose tab is in
    ''' fMain.colInvisibleBereich, are skipped. Each area such as "A\B\C" is walked segment by
    ''' segment with the keys "\A", "\A\B" and "\A\B\C"; a missing key adds a node row at that
    ''' depth, and the leaf row receives the item's cells through insMan. Items sharing the same
    ''' full area end up side by side on one row. The previous scroll position is restored at the
    ''' end.
    ''' </summary>
    Public Sub fillFlex()
        Dim path() As String
        Dim pathVal As String
        Dim i As Integer
        Dim r As Integer = -1
        Dim rowButton As Integer
        Dim colFound As New Collection
        Dim pathFound As String
        Dim row As Integer
        Dim insRow As Integer
        Dim col As Integer
        Dim newpath As Boolean
        Dim treeTop As Integer = -1

        Try
            ' Remember the scroll position so a rebuild does not jump back to the top.
            treeTop = flex.TopRow
        Catch ex As Exception

        End Try

        Try
            Call initFlex()
        Catch ex As Exception
        End Try
        init = True
        Try
            flex.Enabled = False
            flex.Visible = False
            If flex.Rows.Count > 1 Then
                ' Images created for the previous fill are detached and disposed before their rows
                ' are removed, releasing their graphics resources.
                For rowImg As Integer = flex.Rows.Fixed To flex.Rows.Count - 1
                    Dim oldImg As Image = flex.GetCellImage(rowImg, 0)
                    If oldImg IsNot Nothing Then
                        flex.SetCellImage(rowImg, 0, Nothing)
                        oldImg.Dispose()
                    End If
                Next
                flex.Rows.RemoveRange(0, flex.Rows.Count)
            End If
            flex.Rows.Count = 1
            flex.Rows.Fixed = 1
            flex.Cols.Count = 3
            flex.Cols.Fixed = 2
            flex.Cols(1).Visible = False

            insRow = flex.Rows.Count
            Try
                For Each c As clsHandTreeData In colHand
                    Try

                        Try
                            If c.visibleRights <> "" Then
                                If Not cUser.getVisibleAccess(c.visibleRights) Then
                                    Continue For
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                        Try    ' UmbauSteuerung wurde deaktiviert deshalb nicht anzeigen
                            If fMain.colInvisibleBereich.Contains(c.tab) Then
                                Continue For
                            End If
                        Catch ex As Exception

                        End Try
                        ' Empty segments, e.g. from a leading backslash, add no row but still
                        ' count towards the depth and the key: "\A" puts node A at level 1 under
                        ' the key "\\A".
                        path = c.Bereich.Split("\")
                        i = 0
                        For i = 0 To path.GetUpperBound(0)
                            newpath = True
                            If newpath Then
                                Dim strPath As String = path(i)
                                If strPath <> "" Then
                                    pathFound = ""
                                    For j = 0 To i
                                        pathFound = pathFound & "\" & path(j)
                                    Next
                                    ' An inner segment that already has a row needs nothing more.
                                    If colFound.Contains(pathFound) Then
                                        If i < path.GetUpperBound(0) Then
                                            Continue For
                                        End If
                                    End If
                                    r = -1
                                    ' A leaf path seen before is located by comparing the hidden
                                    ' column 1 case-insensitively, so the item joins that existing
                                    ' row; if several rows match, the last one wins.
                                    If colFound.Contains(pathFound) Then
                                        If i < path.GetUpperBound(0) Then
                                            Continue For
                                        Else
                                            For rowButton = flex.Rows.Fixed To flex.Rows.Count - 1
                                                Try
                                                    Dim rowtext As String = flex(rowButton, 1).ToString()
                                                    If rowtext <> "" Then
                                                        If rowtext.ToUpper = pathFound.ToUpper Then
                                                            r = rowButton
                                                        End If
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                            Next
                                        End If
                                    End If
                                    If r < 0 Then
                                        If Not colFound.Contains(pathFound) Then
                                            ' Only the presence of the key in colFound is checked
                                            ' later, not the value stored under it.
                                            colFound.Add(insRow, pathFound)
                                        End If

                                        insRow = flex.Rows.Count
                                        flex.Rows.Add()
                                        flex.Rows(insRow).Height = flexManHeight
                                        flex.Rows(insRow).IsNode = True
                                        flex.Rows(insRow).Node.Level = i
                                        ' Column 1 keeps the full key for later lookups, while
                                        ' column 0 shows the resource text of the single segment.
                                        flex(insRow, 1) = pathFound
                                        pathVal = getSystemResWithoutPrefix(strPath)
                                        flex(insRow, 0) = pathVal

                                        If i = path.GetUpperBound(0) Then
                                            flex.SetCellStyle(insRow, 0, "Level1")
                                            If c.icon <> "" Then
                                                Try
                                                    If IO.File.Exists(appPath & "\Bilder\" & c.icon) Then
                                                        Try
                                                            ' The file image is copied into a new Bitmap and
                                                            ' then disposed, so the file is not held open while
                                                            ' the grid shows the copy.
                                                            Using fileImg As Image = Image.FromFile(appPath & "\Bilder\" & c.icon)
                                                                Dim p As Image = New Bitmap(fileImg)
                                                                flex.SetCellImage(insRow, 0, p)
                                                            End Using
                                                        Catch ex As Exception
                                                        End Try
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                            End If
                                        Else
                                            flex.SetCellStyle(insRow, 0, "Level0")
                                        End If
                                    End If
                                    ' Only the last segment carries data; an area ending in a
                                    ' backslash therefore adds no data cell for its item.
                                    If i = path.GetUpperBound(0) Then
                                        If r >= 0 Then
                                            insMan(r, c)
                                        Else
                                            insMan(insRow, c)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Catch ex As Exception
                        cLog.msgBoxComm(ex, "Error Fill Machine-Tree", True)
                    End Try
                Next
            Catch ex As Exception
                cLog.msgBoxComm(ex, "Error Fill Machine-Tree", True)
            End Try
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error Fill Machine-Tree", True)
        End Try

        Try
            ' leerfelder empty formatieren
            For row = 0 To flex.Rows.Count - 1
                For col = 2 To flex.Cols.Count - 1
                    Dim c As clsHandTreeData = Nothing
                    c = flex.GetUserData(row, col)
                    If c Is Nothing Then
                        Try
                            flex(row, col) = " "
                            flex.SetCellStyle(row, col, "EmptyData")
                        Catch ex As Exception

                        End Try
                    End If
                Next
            Next

        Catch ex As Exception
            ' keine Aktion
        End Try

        ' Must be set before the grid is made visible, because flex_VisibleChanged reads it to
        ' apply the initial tree layout.
        showTree = True

        flex.Enabled = True
        flex.Visible = True
        wWidth = Me.Width
        Try
            If treeTop >= 0 Then
                ' If the grid now has fewer rows than the old top row, scroll to the last row
                ' instead.
                If flex.Rows.Count >= treeTop Then
                    flex.TopRow = treeTop
                Else
                    flex.TopRow = flex.Rows.Count - 1
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking a row expands or collapses its node; a double-click on a data cell also
    ''' reaches flex_MouseDoubleClick.
    ''' </summary>
    Private Sub flex_DoubleClick(sender As Object, e As EventArgs) Handles flex.DoubleClick
        Dim m As Integer
        Try
            m = flex.MouseRow
            If m >= 0 Then
                If flex.Rows(m).Node.Collapsed = True Then
                    flex.Rows(m).Node.Collapsed = False

                Else
                    flex.Rows(m).Node.Collapsed = True
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub flex_EnterCell(sender As Object, e As EventArgs) Handles flex.EnterCell
        Try

            ' The Focus style is shared by the whole grid: the cursor text is black in the tree
            ' column and red on data cells.
            Dim cst As CellStyle = flex.Styles.Focus
            If flex.Col = 0 Then
                cst.ForeColor = Color.Black
            Else
                cst.ForeColor = Color.Red
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub flex_KeyDown(sender As Object, e As KeyEventArgs) Handles flex.KeyDown
        Try
            ' Right arrow in the tree column expands a collapsed node and consumes the key; on an
            ' expanded node it moves to the next column as usual.
            If flex.Col = 0 Then
                If e.KeyCode = Keys.Right Then
                    If flex.Rows(flex.Row).Node.Collapsed = True Then
                        flex.Rows(flex.Row).Node.Collapsed = False
                        e.Handled = True
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' With manualSetBitRule above 1, pressing the mouse already operates the cell; the matching
    ''' MouseUp calls clearBit.
    ''' </summary>
    Private Sub flex_MouseDown(sender As Object, e As MouseEventArgs) Handles flex.MouseDown
        Try
            If manualSetBitRule > 1 Then
                Dim ht As C1.Win.C1FlexGrid.HitTestInfo = flex.HitTest(e.X, e.Y)
                Call setBit(ht.Column, flex.MouseRow)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' With manualSetBitRule of 1 only a double-click operates a cell; with 2 or more both
    ''' mouse-down and double-click do, and rastendSet keeps the second call from toggling a
    ''' latching bit back.
    ''' </summary>
    Private Sub flex_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles flex.MouseDoubleClick
        Try
            If manualSetBitRule > 0 Then
                Dim ht As C1.Win.C1FlexGrid.HitTestInfo = flex.HitTest(e.X, e.Y)
                Call setBit(ht.Column, flex.MouseRow)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Every mouse release ends a momentary press, whichever way it started.
    ''' </summary>
    Private Sub flex_MouseUp(sender As Object, e As MouseEventArgs) Handles flex.MouseUp
        Try
            clearBit()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Operates the item stored in the given cell; cells without an item do nothing. hft items
    ''' write a bit through cAds, either setting it True until clearBit or inverting it; inputVal
    ''' items ask for a new value and write it. The item's plcOffset selects the access form: below
    ''' zero the variable is addressed as a whole, otherwise the bit is addressed by the offset with
    ''' a one-element array.
    ''' </summary>
    Private Sub setBit(ByVal col As Integer, ByVal row As Integer, Optional setBitArt As enumSetBitArt = enumSetBitArt.None)
        Dim c As clsHandTreeData = Nothing
        Dim val(0) As Boolean
        Dim lErr As Long
        Try
            ' wird am Button festgelegt 
            c = flex.GetUserData(row, col)
        Catch ex As Exception
            Exit Sub
        End Try
        If Not c Is Nothing Then
            Try
                activeCol = col
                activeRow = row
                ' While a press is active the cursor cell shows a black double border; clearBit
                ' restores the normal border.
                flex.Styles("Focus").Border.Width = 1
                flex.Styles("Focus").Border.Color = Color.Black
                flex.Styles("Focus").Border.Direction = Global.C1.Win.C1FlexGrid.BorderDirEnum.Both
                flex.Styles("Focus").Border.Style = Global.C1.Win.C1FlexGrid.BorderStyleEnum.Double
            Catch ex As Exception

            End Try
            Try
                flex.Row = row
                flex.Col = col
            Catch ex As Exception
                ' keine Aktion
            End Try
            Try
                ' Items with lockedRights need enabled access; without it a message is shown and
                ' nothing is written, although the cursor has already moved to the cell.
                If c.lockedRights <> "" Then
                    If Not cUser.getEnabledAccess(c.lockedRights) Then
                        res.resName = "System"
                        cLog.msgBoxComm(res.resStr("Funktion is locked (No Rights) !"))
                        Exit Sub
                    End If
                End If
            Catch ex As Exception
            End Try
            Select Case c.Type
                Case clsHandTreeData.enHandTreeTypen.hft   ' Handtree
                    Dim leaveText As String
                    leaveText = c.plcVar & "|" & c.plcOffset
                    ' Every operated hft item is remembered under plcVar and plcOffset joined by "|",
                    ' for example plcVar "X" with offset 3 gives key "X|3". Latching and momentary
                    ' bits are both kept here, so leaving the screen writes False to toggled bits
                    ' as well. Only the first item per key is kept.
                    If Not colSetLeave.Contains(leaveText) Then
                        colSetLeave.Add(c, leaveText)
                    End If
                    Select Case setBitArt
                        Case enumSetBitArt.None
                            ' A latching item is read, inverted and written back, e.g. True
                            ' becomes False. rastendSet blocks further toggles of the same
                            ' variable until clearBit, so one physical press toggles once even if
                            ' several events reach setBit. If the read fails nothing is written
                            ' and rastendSet stays unchanged.
                            If c.rastend Then
                                If rastendSet <> c.plcVar Then
                                    If c.plcOffset < 0 Then
                                        lErr = cAds.ReadFromPLC(c.plcVar, val(0), False)
                                        If lErr = 0 Then
                                            val(0) = Not val(0)
                                            lErr = cAds.WriteToPLC(c.plcVar, val(0), False)
                                            rastendSet = c.plcVar
                                        End If
                                    Else
                                        lErr = cAds.ReadFromPLC(c.plcVar, c.plcOffset, val, 1, False)
                                        If lErr = 0 Then
                                            val(0) = Not val(0)
                                            lErr = cAds.WriteToPLC(c.plcVar, c.plcOffset, val, False)
                                            rastendSet = c.plcVar
                                        End If
                                    End If
                                End If
                            Else
                                ' A momentary item is queued before the write, so clearBit resets
                                ' it even when the write reports an error.
                                colSet.Add(c)
                                If c.plcOffset < 0 Then
                                    lErr = cAds.WriteToPLC(c.plcVar, True, False)
                                Else
                                    val(0) = True
                                    lErr = cAds.WriteToPLC(c.plcVar, c.plcOffset, val, False)
                                End If
                            End If
                        ' Forces momentary behaviour on any item, latching ones included.
                        Case enumSetBitArt.Immediately
                            colSet.Add(c)
                            If c.plcOffset < 0 Then
                                lErr = cAds.WriteToPLC(c.plcVar, True, False)
                            Else
                                val(0) = True
                                lErr = cAds.WriteToPLC(c.plcVar, c.plcOffset, val, False)
                            End If
                        ' Forces toggling on any item, using the same rastendSet guard as a
                        ' latching item.
                        Case enumSetBitArt.Toggling
                            If rastendSet <> c.plcVar Then
                                If c.plcOffset < 0 Then
                                    lErr = cAds.ReadFromPLC(c.plcVar, val(0), False)
                                    If lErr = 0 Then
                                        val(0) = Not val(0)
                                        lErr = cAds.WriteToPLC(c.plcVar, val(0), False)
                                        rastendSet = c.plcVar
                                    End If
                                Else
                                    lErr = cAds.ReadFromPLC(c.plcVar, c.plcOffset, val, 1, False)
                                    If lErr = 0 Then
                                        val(0) = Not val(0)
                                        lErr = cAds.WriteToPLC(c.plcVar, c.plcOffset, val, False)
                                        rastendSet = c.plcVar
                                    End If
                                End If
                            End If
                    End Select


                Case clsHandTreeData.enHandTreeTypen.inputVal
                    Try
                        Dim text As String
                        ' The cell's current text is offered as the default of the input box.
                        text = flex(row, col).ToString
                        Dim rec As Rectangle = flex.GetCellRect(row, col)
                        rec.X = rec.X + flex.Left
                        rec.Y = rec.Y + flex.Top
                        ' The input box is placed at the cell in form coordinates, but no lower
                        ' than 150 pixels above the grid's bottom edge; e.g. a grid with Top 50
                        ' and Height 400 moves a cell at Y 420 up to Y 300.
                        If rec.Y + 150 > flex.Top + flex.Height Then rec.Y = flex.Top + flex.Height - 150
                        Dim newVal As String = InputBox(c.Caption, c.Bereich, text, rec.X, rec.Y)
                        ' An empty answer, which is also what Cancel returns, writes nothing.
                        If newVal <> "" Then lErr = cAds.WriteToPLC(c.plcVar, newVal, False)
                    Catch ex As Exception

                    End Try
            End Select
        End If
    End Sub


    ''' <summary>
    ''' Ends a press: restores the cursor border, writes False to every queued momentary item,
    ''' always from the first position, until colSet is empty, then releases the toggle guard. An
    ''' exception during a write leaves the remaining items queued for the next call, but rastendSet
    ''' is still cleared.
    ''' </summary>
    Private Sub clearBit()
        Try
            activeCol = -1
            activeRow = -1
            flex.Styles("Focus").Border.Width = 1
            flex.Styles("Focus").Border.Color = Color.FromKnownColor(KnownColor.Control)
            flex.Styles("Focus").Border.Direction = Global.C1.Win.C1FlexGrid.BorderDirEnum.Vertical
            flex.Styles("Focus").Border.Style = Global.C1.Win.C1FlexGrid.BorderStyleEnum.Flat
        Catch ex As Exception

        End Try
        Try
            Dim val(0) As Boolean
            If colSet.Count > 0 Then
Retry:
                Dim c As clsHandTreeData
                c = colSet(1)
                Dim lErr As Long
                If c.plcOffset < 0 Then
                    lErr = cAds.WriteToPLC(c.plcVar, False, False)
                Else
                    val(0) = False
                    lErr = cAds.WriteToPLC(c.plcVar, c.plcOffset, val, False)
                End If
                colSet.Remove(1)
                If colSet.Count > 0 Then GoTo Retry
            End If

        Catch ex As Exception

        End Try
        rastendSet = ""
    End Sub

    ''' <summary>
    ''' Same draining loop as clearBit, applied to every hft item operated while the form was open,
    ''' so the form is left with those bits False whether they were momentary or latching.
    ''' </summary>
    Private Sub clearBitLeave()
        Try
            activeCol = -1
            activeRow = -1
            flex.Styles("Focus").Border.Width = 1
            flex.Styles("Focus").Border.Color = Color.FromKnownColor(KnownColor.Control)
            flex.Styles("Focus").Border.Direction = Global.C1.Win.C1FlexGrid.BorderDirEnum.Vertical
            flex.Styles("Focus").Border.Style = Global.C1.Win.C1FlexGrid.BorderStyleEnum.Flat
        Catch ex As Exception

        End Try
        Try
            Dim val(0) As Boolean
            If colSetLeave.Count > 0 Then
Retry:
                Dim c As clsHandTreeData
                c = colSetLeave(1)
                Dim lErr As Long
                If c.plcOffset < 0 Then
                    lErr = cAds.WriteToPLC(c.plcVar, False, False)
                Else
                    val(0) = False
                    lErr = cAds.WriteToPLC(c.plcVar, c.plcOffset, val, False)
                End If
                colSetLeave.Remove(1)
                If colSetLeave.Count > 0 Then GoTo Retry
            End If

        Catch ex As Exception

        End Try
        rastendSet = ""
    End Sub

    ''' <summary>
    ''' Leaves the form: momentary bits first, then all operated bits, then hide. The form is only
    ''' hidden, so init stays True and the grid is not rebuilt on the next display.
    ''' </summary>
    Private Sub ende()
        Try
            Call clearBit()
        Catch ex As Exception

        End Try
        Try
            Call clearBitLeave()
        Catch ex As Exception

        End Try
        Try
            Hide()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub flex_SelChange(sender As Object, e As EventArgs) Handles flex.SelChange
        Try
            changeSel()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Moves the highlight of the tree cell to the selected row. Static variables keep the
    ''' previously highlighted row and its original style, which is restored before the new row is
    ''' styled, so only one row shows "Select" at a time. With delete the old highlight is removed
    ''' and no new one is set.
    ''' </summary>
    Public Sub changeSel(Optional delete As Boolean = False)
        Try
            Static cStyle As CellStyle = Nothing
            Static sel As Integer = -1
            Static topRow As Integer = -1
            Dim row As Integer
            ' Column 1 is hidden and holds only the path key, so the cursor is moved to the tree
            ' column instead.
            If flex.Col = 1 Then flex.Col = 0
            If sel >= 0 Then
                Try
                    flex.SetCellStyle(sel, 0, cStyle)
                Catch ex As Exception
                End Try
            End If
            If delete Then
                sel = 0
                Exit Sub
            End If
            row = flex.RowSel
            If row >= 0 Then
                sel = row
                Try
                    cStyle = flex.GetCellStyle(row, 0)
                    flex.SetCellStyle(row, 0, "Select")
                Catch ex As Exception
                End Try
                Try  ' scrolling wenn selected row to bottom
                    ' If the selected row lies above the visible area, scroll back to the last
                    ' remembered top row, or to the row itself when none is known.
                    If flex.TopRow > row Then
                        If topRow > 0 Then
                            flex.TopRow = topRow
                        Else
                            flex.TopRow = row
                        End If
                    End If
                    topRow = flex.TopRow
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the data cells of the rows currently on screen from the PLC. For each row the scan
    ''' stops at the first column without an item, since insMan packs cells to the left. The result
    ''' is always 1 and the timer ignores it. Nothing is read while the form is hidden.
    ''' </summary>
    Private Function updateFlexValues(flex As C1.Win.C1FlexGrid.C1FlexGrid) As Long
        updateFlexValues = 1
        Dim c As clsHandTreeData
        Dim path As String
        Dim val() As Boolean = New Boolean() {False}
        Dim top As Integer
        Dim bottom As Integer
        Dim i As Integer
        Dim lErr As Long

        If Not Me.Visible Then Exit Function
        top = flex.TopRow
        bottom = flex.BottomRow
        For i = top To bottom

            If flex.Rows(i).IsVisible Then
                For y = 2 To flex.Cols.Count - 1
                    c = flex.GetUserData(i, y)
                    If c Is Nothing Then Exit For
                    If Not c Is Nothing Then
                        Select Case c.Type
                            Case clsHandTreeData.enHandTreeTypen.hft
                                ' hft cells show their status variable: a True value switches to
                                ' the "Stat" variant of the cell's style, and False or an empty
                                ' plcStatus keeps the plain style; a failed read leaves the cell
                                ' as it was.
                                path = c.plcStatus
                                If path <> "" Then
                                    If c.plcOffset < 0 Then
                                        lErr = cAds.ReadFromPLC(path, val(0), False)
                                    Else
                                        lErr = cAds.ReadFromPLC(path, c.plcOffset, val, 1, False)
                                    End If

                                    If lErr = 0 Then
                                        If val(0) Then
                                            If c.rastend Then
                                                flex.SetCellStyle(i, y, "DataRastendStat")
                                            Else
                                                flex.SetCellStyle(i, y, "DataStat")
                                            End If
                                        Else
                                            If c.rastend Then
                                                flex.SetCellStyle(i, y, "DataRastend")
                                                flex.SetCellImage(i, y, Nothing)
                                            Else
                                                flex.SetCellStyle(i, y, "Data")
                                            End If

                                        End If
                                    End If
                                End If

                            Case clsHandTreeData.enHandTreeTypen.inputVal
                                Dim v As String = ""
                                path = c.plcVar
                                If path <> "" Then
                                    ' Input cells show the current value of their variable as
                                    ' text.
                                    lErr = cAds.ReadFromPLC(path, v, False)
                                End If
                                If lErr = 0 Then
                                    flex.Rows(i)(y) = v
                                End If


                        End Select
                    End If
                Next
            End If
        Next
    End Function

    ''' <summary>
    ''' Timer driven refresh with a static guard so a slow PLC read cannot overlap with the next
    ''' tick. Columns are auto-sized only when the top row differs from resizeGrid, i.e. after
    ''' scrolling or after a size, position or cell change has reset it to -1.
    ''' </summary>
    Private Sub tmtRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmtRefresh.Tick
        Static running As Boolean = False
        If running Then Exit Sub
        running = True
        Try
            Call updateFlexValues(flex)
        Catch ex As Exception

        End Try
        Try
            If resizeGrid <> flex.TopRow Then
                resizeGrid = flex.TopRow
                For i = 0 To flex.Cols.Count - 1
                    flex.AutoSizeCol(i)
                Next
            End If
        Catch ex As Exception

        End Try
        running = False
    End Sub

    ''' <summary>
    ''' Runs after fillFlex makes the grid visible: while showTree is set, the tree is opened to
    ''' treeLevel and collapsNodes is applied to the nodes. showTree is then cleared, so later
    ''' visibility changes keep the operator's expanded nodes.
    ''' </summary>
    Private Sub flex_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles flex.VisibleChanged
        Try
            Dim flex As C1.Win.C1FlexGrid.C1FlexGrid
            flex = sender
            If flex.Visible And showTree Then
                Try
                    Me.flex.Tree.Show(treeLevel)
                Catch ex As Exception
                End Try
                Try
                    collapsNodes(Me.flex.Nodes)
                Catch ex As Exception
                End Try
                showTree = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' After the form's resources are edited the grid is marked stale and rebuilt on the next
    ''' display.
    ''' </summary>
    Private Sub cFormRes_refreshFormAfterEdit() Handles cFormRes.refreshFormAfterEdit
        Try
            Call reInit()
        Catch ex As Exception


        End Try
    End Sub

    ''' <summary>
    ''' Forces the next timer tick to auto-size the columns again.
    ''' </summary>
    Private Sub frmPlcMan_ClientSizeChanged(sender As Object, e As EventArgs) Handles Me.ClientSizeChanged
        Try
            resizeGrid = -1
        Catch ex As Exception

        End Try
    End Sub


    Private Sub flex_RowColChange(sender As Object, e As EventArgs) Handles flex.RowColChange
        Try
            resizeGrid = -1
        Catch ex As Exception

        End Try
    End Sub


    Private Sub flex_LocationChanged(sender As Object, e As EventArgs) Handles flex.LocationChanged
        Try
            resizeGrid = -1
        Catch ex As Exception

        End Try
    End Sub
End Class
