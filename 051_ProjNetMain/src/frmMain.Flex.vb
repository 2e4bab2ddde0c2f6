' This partial form class builds the per-region tool menus, sets up the C1 FlexGrid tree that
' shows the machine-application hierarchy, and rebinds the data grids when the user picks a node.
' A click or the Enter key goes through doFlexSelect, which reads the clsConn stored as user data
' in column 0 of the current row. It chooses a target id first by currendRegion, then by the
' selected tab, and passes that id to rebind. The tab Enter handlers do the same for aktClsConn
' and skip the work while flagRebind is set. initFlex resets the grid to one header row, so it has
' to run before the tree is filled; the visibility handler mirrors the form's visible state to a
' PLC variable and a user text event.
Imports projStyleIcons
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1TrueDBGrid
Imports projTpyParser
Imports projFIp
Imports System.Runtime.InteropServices
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Globale Daten"
#End Region

#Region "Menuitems buildup"
    ''' <summary>
    ''' Adds one menu entry per call to the drop-down menu of the connection's region. When Base
    ''' differs from the previous Base seen for that region, a LightCyan folder item is inserted
    ''' before the entry. For example, the calls (A,x), (A,y), (B,z) produce folder A, x, y, folder
    ''' B, z. SPSFehler, SPSTexte and unknown regions add nothing. Watch sets its flag and menu and
    ''' then returns before anything is added.
    ''' </summary>
    Public Sub fillToolMenu(ByVal clsC As clsConn, ByVal Base As String, ByVal Menu As String)
        Try
            Static drop As New ToolStripDropDown
            Dim str As String
            Dim tmp As ToolStripItem
            Dim mnu As ToolStripMenuItem
            ' These Static locals keep their value between calls. They hold the last Base added
            ' for each region, which is what makes the folder grouping work across successive
            ' calls.
            Static MBase As String
            Static CBase As String
            Static HBase As String
            Dim K As String
            Dim Base2 As String = ""

            Select Case clsC.region
                Case clsConnBuilder.enumRegion.Maschdat
                    ''Masch-Daten
                    Base2 = "Masch-"
                    ''ToolStripMenuItem
                    flagMnuMaschdat = True
                    mnu = mnuMaschdat
                    ' K is only a local copy of the region's last base, so the new base has to be
                    ' written back to the matching Static further down.
                    K = MBase
                Case clsConnBuilder.enumRegion.Maschkonst
                    ''ToolStripMenuItem
                    Base2 = "Konst-"
                    flagMnuMaschkonst = True
                    mnu = mnuMaschkonst
                    K = CBase
                Case clsConnBuilder.enumRegion.SPSFehler
                    Exit Sub
                Case clsConnBuilder.enumRegion.SPSTexte
                    Exit Sub
                Case clsConnBuilder.enumRegion.SPSHand
                    ''SPS-Handbedienpanel
                    Base2 = "Man-"
                    flagMnuSPSHand = True
                    mnu = mnuSPSHand
                    K = HBase
                Case clsConnBuilder.enumRegion.Watch
                    ''ToolStripMenuItem
                    Base2 = "Watch-"
                    flagMnuWatch = True
                    mnu = mnuWatch
                    Exit Sub
                Case Else
                    Exit Sub
            End Select

            ' The limit is checked once, before both adds. A call that passes it can still add a
            ' folder and an entry, so the count can end up to two above maxMaschdatMenue.
            If mnu.DropDownItems.Count > maxMaschdatMenue Then
                Exit Sub
            End If

            If Base <> K Then
                ' The display text also becomes the item Name. Tag carries the connection id, so
                ' the shared click handler can tell the items apart.
                str = getSystemResWithoutPrefix(Base)
                tmp = mnu.DropDownItems.Add(str)
                tmp.Name = str
                tmp.Tag = clsC.id
                tmp.ImageAlign = ContentAlignment.MiddleLeft
                tmp.ImageScaling = ToolStripItemImageScaling.SizeToFit
                tmp.Image = getImageDef("Folder", "")
                tmp.BackColor = System.Drawing.Color.LightCyan
                AddHandler tmp.Click, AddressOf ToolMenuStrip_Click

                K = Base
                ' Stores the new base in the Static for this region, so the next call with the
                ' same Base adds no further folder item.
                Select Case clsC.region
                    Case clsConnBuilder.enumRegion.Maschdat
                        MBase = K
                    Case clsConnBuilder.enumRegion.Maschkonst
                        CBase = K
                    Case clsConnBuilder.enumRegion.SPSFehler
                        Exit Sub
                    Case clsConnBuilder.enumRegion.SPSTexte
                        Exit Sub
                    Case clsConnBuilder.enumRegion.SPSHand
                        HBase = K
                    Case clsConnBuilder.enumRegion.Watch
                        Exit Sub
                    Case Else
                        Exit Sub
                End Select
            End If
            ' The entry item gets no image or colour, unlike the folder item, which shows the
            ' grouping visually.
            str = getSystemResWithoutPrefix(Menu)
            tmp = mnu.DropDownItems.Add(str)
            tmp.Name = str
            tmp.Tag = clsC.id
            AddHandler tmp.Click, AddressOf ToolMenuStrip_Click
        Catch ex As Exception
            ' Any failure while building the menu is reported through cLog instead of being thrown
            ' to the caller.
            cLog.msgBoxComm(ex, True)
        End Try
    End Sub
#End Region

#Region "Anzeique Hierarchie MaschinenApplikation"
    ''' <summary>
    ''' Configures the tree grid's fonts, row height, node images and named styles, then leaves the
    ''' grid disabled and hidden. Errors in either Try block are swallowed, so the grid falls back
    ''' to whatever defaults it already had.
    ''' </summary>
    Public Sub initFlex()
        Try
            Dim fSize As Size = New Size

            flex.HighLight = HighLightEnum.Always
            flex.KeyActionEnter = KeyActionEnum.None
            flex.KeyActionTab = KeyActionEnum.None
            flex.ShowCellLabels = True
            flex.ShowCursor = True
            flex.AllowSorting = AllowSortingEnum.None

            ' The indent grows with the font size. For example, a treeFontSize of 12 gives an
            ' indent of 22.
            flex.Font = New System.Drawing.Font(flex.Font.FontFamily.Name, treeFontSize)
            flex.Tree.Indent = treeFontSize + 10

            ' From size 10 upward, the row height is the measured font height plus 8 pixels. Below
            ' 10, rows are a fixed 24 pixels and no custom expand or collapse images are used.
            If (treeFontSize >= 10) Then
                cBuild.getFontSizeAsGraphic(flex.Font, fSize)
                flex.Rows.DefaultSize = fSize.Height + 8
                ''nur einmal setzen da lange laufzeit
                If (treeFontSize >= 12) Then
                    ' Sizes 12 and above use the "Plus" and "Minus" images. Sizes 10 and 11 use
                    ' the smaller "Plus10" and "Minus10" images.
                    flex.Tree.NodeImageCollapsed = fRefresh.imgCtrl.Images.Item("Plus")
                    flex.Tree.NodeImageExpanded = fRefresh.imgCtrl.Images.Item("Minus")
                Else
                    flex.Tree.NodeImageCollapsed = fRefresh.imgCtrl.Images.Item("Plus10")
                    flex.Tree.NodeImageExpanded = fRefresh.imgCtrl.Images.Item("Minus10")
                End If
            Else
                flex.Rows.DefaultSize = 24
                Try
                    flex.Tree.NodeImageCollapsed = Nothing
                    flex.Tree.NodeImageExpanded = Nothing
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception
            ''keine Aktion, bleibt default
        End Try

        Try
            ' Setting the row count to 1 discards every existing row and leaves only the fixed
            ' header row. EnterCell later writes the current top-level node text into that header
            ' row.
            flex.Rows.Count = 1
            flex.Rows.Fixed = 1 ''die Anzahl Kopfzeilen bzw. nicht scrollbaren Zeilen
            flex.Cols.Count = 2 ''final so viele wie die Kopfzeilen Breite
            flex.Cols.Fixed = 0 ''noch nicht festgelegt
            flex.AllowEditing = False
            flex.AllowResizing = AllowResizingEnum.None
            flex.AllowDelete = False
            flex.AllowAddNew = False
            flex.ExtendLastCol = True
            flex.Cols.MinSize = 100
            flex.Styles.EmptyArea.BackColor = Color.White
            flex.Styles.Normal.Font = New System.Drawing.Font(flex.Styles.Normal.Font.FontFamily.Name, treeFontSize)

            ' The named styles are looked up by name elsewhere. Level0 to Level3 differ only in
            ' back colour. Level0 takes its font from Normal, which was set just above, while the
            ' others set the same font explicitly.
            With flex.Styles.Add("Level0", flex.Styles.Normal)
                .Border.Direction = BorderDirEnum.Vertical
                .TextAlign = TextAlignEnum.LeftTop

                .WordWrap = True
                .Trimming = StringTrimming.EllipsisCharacter
                .TextEffect = TextEffectEnum.Flat
                .TextDirection = TextDirectionEnum.Normal

                .BackColor = Color.AntiqueWhite
                .ForeColor = Color.Black

            End With

            With flex.Styles.Add("Level1", flex.Styles.Normal)
                .Font = New System.Drawing.Font(.Font.FontFamily.Name, treeFontSize)
                .Border.Direction = BorderDirEnum.Vertical
                .TextAlign = TextAlignEnum.LeftTop

                .WordWrap = True
                .Trimming = StringTrimming.EllipsisCharacter
                .TextEffect = TextEffectEnum.Flat
                .TextDirection = TextDirectionEnum.Normal

                .TextAlign = TextAlignEnum.LeftTop
                .BackColor = Color.AliceBlue
                .ForeColor = Color.Black
            End With

            With flex.Styles.Add("Level2", flex.Styles.Normal)
                .Font = New System.Drawing.Font(.Font.FontFamily.Name, treeFontSize)
                .Border.Direction = BorderDirEnum.Vertical
                .TextAlign = TextAlignEnum.LeftTop

                .WordWrap = True
                .Trimming = StringTrimming.EllipsisCharacter
                .TextEffect = TextEffectEnum.Flat
                .TextDirection = TextDirectionEnum.Normal

                .BackColor = Color.White
                .ForeColor = Color.Black

            End With
            With flex.Styles.Add("Level3", flex.Styles.Normal)
                .Font = New System.Drawing.Font(.Font.FontFamily.Name, treeFontSize)
                .Border.Direction = BorderDirEnum.Vertical
                .TextAlign = TextAlignEnum.LeftTop

                .WordWrap = True
                .Trimming = StringTrimming.EllipsisCharacter
                .TextEffect = TextEffectEnum.Flat
                .TextDirection = TextDirectionEnum.Normal

                .BackColor = Color.WhiteSmoke
                .ForeColor = Color.Black

            End With
            With flex.Styles.Add("Select", flex.Styles.Normal)
                .Font = New System.Drawing.Font(.Font.FontFamily.Name, treeFontSize)
                .Border.Direction = BorderDirEnum.Vertical
                .TextAlign = TextAlignEnum.LeftTop

                .WordWrap = True
                .Trimming = StringTrimming.EllipsisCharacter
                .TextEffect = TextEffectEnum.Flat
                .TextDirection = TextDirectionEnum.Normal

                .TextAlign = TextAlignEnum.LeftTop
                .BackColor = SystemColors.Highlight
                .ForeColor = Color.Black
            End With
            With flex.Styles.Add("TabSelect", flex.Styles.Normal)
                .Font = New System.Drawing.Font(.Font.FontFamily.Name, treeFontSize)
                .Border.Direction = BorderDirEnum.Vertical
                .TextAlign = TextAlignEnum.LeftTop

                .WordWrap = True
                .Trimming = StringTrimming.EllipsisCharacter
                .TextEffect = TextEffectEnum.Flat
                .TextDirection = TextDirectionEnum.Normal

                .TextAlign = TextAlignEnum.LeftTop
                .BackColor = Color.Salmon
                .ForeColor = Color.Black
            End With
            ' The tree lives in column 0, the same column where doFlexSelect reads each row's
            ' clsConn user data.
            flex.Tree.Column = 0
            flex.Tree.Style = TreeStyleFlags.Lines Or TreeStyleFlags.Symbols _
                        Or TreeStyleFlags.ButtonBar Or TreeStyleFlags.Leaf

            ' Merging by nodes lets node rows span the columns, and row selection makes the whole
            ' row the unit of choice.
            flex.AllowMerging = AllowMergingEnum.Nodes
            flex.SelectionMode = SelectionModeEnum.Row
            flex.Enabled = False
            flex.Visible = False


        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "Flex Select on Click or Keydown"
    ''' <summary>
    ''' Chooses which connection to show for the selected row. If the row's connection is already
    ''' current, it only refocuses the grid. Otherwise the linked connection for currendRegion wins,
    ''' then the one for the selected tab; SPSHand is considered only when flagSPSHandOnOff = 1.
    ''' Failing both, the row's own id is used. Example: the row has id 5, its clsIdMaschkonst has
    ''' id 7, the region is Maschkonst and the current id is 3, so rebind(7) runs. Without a
    ''' clsIdMaschkonst it falls through to the tab checks and finally to rebind(5).
    ''' </summary>
    Private Sub doFlexSelect()
        Try
            Dim aConn As clsConn = Nothing

            ' Rows without user data give Nothing and nothing happens. Data of another type makes
            ' CType throw, and the outer Catch silently ignores it.
            aConn = CType(flex.GetUserData(flex.Row, 0), clsConn)
            If Not aConn Is Nothing Then
                If Not aktClsConn Is Nothing Then
                    If aConn.id = aktClsConn.id Then
                        flex.Focus()
                        Exit Sub
                    End If
                End If
                ' If the region has no linked connection for this row, the Case exits without
                ' result. Control then continues into the tab-based checks instead of leaving the
                ' method.
                Select Case currendRegion
                    Case clsConnBuilder.enumRegion.Maschdat
                        If Not aConn.clsIdMaschdat Is Nothing Then
                            If Not aktClsConn Is Nothing AndAlso aConn.clsIdMaschdat.id = aktClsConn.id Then
                                flex.Focus()
                                Exit Sub
                            End If
                            rebind(aConn.clsIdMaschdat.id)
                            Exit Sub
                        End If
                    Case clsConnBuilder.enumRegion.Maschkonst
                        If Not aConn.clsIdMaschkonst Is Nothing Then
                            If Not aktClsConn Is Nothing AndAlso aConn.clsIdMaschkonst.id = aktClsConn.id Then
                                flex.Focus()
                                Exit Sub
                            End If
                            rebind(aConn.clsIdMaschkonst.id)
                            Exit Sub
                        End If
                    Case clsConnBuilder.enumRegion.SPSHand
                        If Not aConn.clsIdSPSHand Is Nothing Then
                            If Not aktClsConn Is Nothing AndAlso aConn.clsIdSPSHand.id = aktClsConn.id Then
                                flex.Focus()
                                Exit Sub
                            End If
                            rebind(aConn.clsIdSPSHand.id)
                            Exit Sub
                        End If
                    Case Else

                End Select
                If TabMain.SelectedTab Is TabPageMaschdat Then
                    If Not aConn.clsIdMaschdat Is Nothing Then
                        If Not aktClsConn Is Nothing AndAlso aConn.clsIdMaschdat.id = aktClsConn.id Then
                            flex.Focus()
                            Exit Sub
                        End If
                        rebind(aConn.clsIdMaschdat.id)
                        Exit Sub
                    End If
                End If
                If TabMain.SelectedTab Is TabPageMaschkonst Then
                    If Not aConn.clsIdMaschkonst Is Nothing Then
                        If Not aktClsConn Is Nothing AndAlso aConn.clsIdMaschkonst.id = aktClsConn.id Then
                            flex.Focus()
                            Exit Sub
                        End If
                        rebind(aConn.clsIdMaschkonst.id)
                        Exit Sub
                    End If
                End If
                If TabMain.SelectedTab Is TabPageSPSHand Then
                    If flagSPSHandOnOff = 1 Then
                        If Not aConn.clsIdSPSHand Is Nothing Then
                            If Not aktClsConn Is Nothing AndAlso aConn.clsIdSPSHand.id = aktClsConn.id Then
                                flex.Focus()
                                Exit Sub
                            End If
                            rebind(aConn.clsIdSPSHand.id)
                            Exit Sub
                        End If
                    End If
                End If
                rebind(aConn.id)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' A single click selects; expanding and collapsing is left to the DoubleClick handler.
    ''' </summary>
    Private Sub flex_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles flex.Click
        Try
            doFlexSelect()
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Open Close Node"
    Private Sub flex_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles flex.DoubleClick
        Try
            ' MouseRow is negative when the pointer is not over a row, for example on the empty
            ' area. Toggling is then skipped.
            Dim r As Integer = flex.MouseRow
            If r < 0 Then Exit Sub
            If flex.Rows(r).Node.Collapsed Then
                flex.Rows(r).Node.Collapsed = False
            Else
                flex.Rows(r).Node.Collapsed = True
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shows the text of the selected row's parent node in header cell (0,0), or the row's own text
    ''' if it is a root node. Only one level is climbed, so a level-2 row shows its level-1 parent
    ''' rather than the root. Rows without a node clear the header cell.
    ''' </summary>
    Private Sub flex_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles flex.EnterCell
        Dim tmp As String = ""
        Dim r As Integer
        Try
            r = flex.Row
            If r < 0 Then Exit Sub
            If Not flex.Rows(r).Node Is Nothing Then
                If flex.Rows(r).Node.Parent Is Nothing Then
                    tmp = flex.Rows(r).Node.Data.ToString
                Else
                    tmp = flex.Rows(r).Node.Parent.Data.ToString
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            flex.Item(0, 0) = tmp
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The grid's own Enter action was switched off in initFlex. Setting Handled here also keeps
    ''' the key from reaching any default processing.
    ''' </summary>
    Private Sub flex_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flex.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                doFlexSelect()
                e.Handled = True
            End If
        Catch ex As Exception
        End Try
    End Sub


#End Region

#Region "Grid Edit"
    ''' <summary>
    ''' True unlocks every column of the first split and lets it take focus; False makes them
    ''' read-only and skips them during focus moves. Other splits are not touched.
    ''' </summary>
    Private Sub editGrid(ByVal b As Boolean)
        Try
            Dim dc As C1DisplayColumn
            For Each dc In grid1.Splits(0).DisplayColumns
                dc.Locked = Not b
                dc.AllowFocus = b
            Next

        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Tab Changed"
    ''' <summary>
    ''' flagRebind stops tab changes made during a rebind from starting another rebind. A missing
    ''' aktClsConn raises an exception that the Catch swallows. The region is recorded so that later
    ''' tree selections prefer the Maschkonst link. The rebind runs only when the current connection
    ''' is not already that link.
    ''' </summary>
    Private Sub TabPageMaschkonst_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPageMaschkonst.Enter
        If flagRebind Then Exit Sub
        Try
            If Not aktClsConn.clsIdMaschkonst Is Nothing Then
                If aktClsConn.id <> aktClsConn.clsIdMaschkonst.id Then
                    currendRegion = clsConnBuilder.enumRegion.Maschkonst
                    rebind(aktClsConn.clsIdMaschkonst.id)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Works like the Maschkonst handler, but for the SPSHand link and region.
    ''' </summary>
    Private Sub TabPageSPSHand_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPageSPSHand.Enter
        If flagRebind Then Exit Sub
        Try
            If Not aktClsConn.clsIdSPSHand Is Nothing Then
                If aktClsConn.id <> aktClsConn.clsIdSPSHand.id Then
                    currendRegion = clsConnBuilder.enumRegion.SPSHand
                    rebind(aktClsConn.clsIdSPSHand.id)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Works like the Maschkonst handler, but for the Maschdat link and region.
    ''' </summary>
    Private Sub TabPageMaschdat_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPageMaschdat.Enter
        If flagRebind Then Exit Sub
        Try
            If Not aktClsConn.clsIdMaschdat Is Nothing Then
                If aktClsConn.id <> aktClsConn.clsIdMaschdat.id Then
                    currendRegion = clsConnBuilder.enumRegion.Maschdat
                    rebind(aktClsConn.clsIdMaschdat.id)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub


#End Region

#Region "Visible Changed"
    ''' <summary>
    ''' Each step has its own Try, so a failed PLC write does not stop the user text event or the
    ''' hide handling below it.
    ''' </summary>
    Private Sub frmMain_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Try
            Try
                ' The PLC flag is written only when a variable name is configured. It receives
                ' True when the form becomes visible and False when it is hidden.
                If (plcVarMachineMenuAktiv <> "") Then
                    If Me.Visible Then
                        cAds.WriteToPLC(plcVarMachineMenuAktiv, True, True)
                    Else
                        cAds.WriteToPLC(plcVarMachineMenuAktiv, False, True)
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                If Not Me.Visible Then
                    cBuild.fireUserTextEvent("frmMain", "Hide")
                Else
                    cBuild.fireUserTextEvent("frmMain", "Visible")
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception

        End Try
        Try
            If Not Me.Visible Then
                If (cHand Is Nothing) Then Exit Sub
                ' On hide, the hand-panel helper gets row -1, the value used here to clear its row
                ' selection.
                cHand.rowChange(-1)
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Updates"
    ''' <summary>
    ''' After touch input changes a cell, the current connection is marked for update before the
    ''' grids are refreshed at that row and column. No connection means nothing to update.
    ''' </summary>
    Private Sub cGridRes_updateAfterTouchInput(row As Integer, col As Integer) Handles cGridRes.updateAfterTouchInput
        Try
            If (aktClsConn Is Nothing) Then Exit Sub
            aktClsConn.flagUpdate = True
            updateGrids(row, col, aktClsConn)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Every selection change in the tree is forwarded to changeSel with False. Its exceptions are
    ''' ignored like the other grid handlers.
    ''' </summary>
    Private Sub flex_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles flex.SelChange
        Try
            changeSel(False)
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
