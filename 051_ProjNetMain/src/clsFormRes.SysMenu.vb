' Builds and refreshes a form's "System" context menu. addSysMenu picks a ContextMenuStrip: the
' shared sysmenu field when withoutSystemMenu is set, otherwise the form's own strip. It then adds
' each entry only if a Find by Name finds nothing, tags it with a clsMenuTag holding its menu id
' and icon, and wires it to mnu_Click, which passes the item on to callSysMenuItemClicked. Bit 0
' of cUser.currentMember decides whether rights-bound entries are shown. lockSysMenu later
' reapplies that bit to an existing menu without adding anything, and mnuPrint_MouseEnter relabels
' the Print drop-down on each hover.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1TrueDBGrid
Imports projMenu
Imports C1.C1Report
Imports C1.Win.C1Report
Imports stComTypes = TpyParser_Net.ComTypes
Imports stStComTypes = ProjNetMain.clsTreeNode.stStComTypes
Imports ADODB

Imports projStyleIcons.StyleIcons

Partial Public Class clsFormRes

    ''' <summary>
    ''' Returns 1 on every path shown, including early exits and caught errors, so callers cannot
    ''' tell a built menu from a skipped one by the result.
    ''' </summary>
    Private Function addSysMenu(ByVal sender As Object, ByVal frm As Form, ByVal refresh As Boolean) As Integer
        ' Systemmenu anzeigen
        addSysMenu = 1    ' erfolgreicher Durchlauf
        Dim baseParent As ToolStrip
        Dim sysitem As ToolStripItem    ' SystemMenüItem
        Dim newTag As clsMenuTag
        Dim searchName As String
        Dim searchItem() As ToolStripItem ' ToolStrip nach dem Search Item
        Try
            ' Without a current user nothing is built, because the rights checks below all read
            ' cUser.currentMember.
            If cUser Is Nothing Then Exit Function
        Catch ex As Exception
        End Try
        Try
            ' With withoutSystemMenu the strip lives only in the class field and is not attached
            ' to frm here, so one strip is created once and reused by later calls.
            If withoutSystemMenu Then
                If sysmenu Is Nothing Then
                    sysmenu = New ContextMenuStrip
                    ' A new ContextMenuStrip starts with a 16x16 ImageScalingSize; only the height
                    ' is compared, but both sides are set, e.g. 16x16 becomes 32x32 when
                    ' contextMenuStripImageMinSize is 32.
                    If sysmenu.ImageScalingSize.Height <> contextMenuStripImageMinSize Then
                        sysmenu.ImageScalingSize = New Size(contextMenuStripImageMinSize, contextMenuStripImageMinSize)
                    End If
                End If
            Else
                ' Otherwise the form's own strip is used; one is created and attached only when
                ' the form has none, so the next call finds the same strip through
                ' frm.ContextMenuStrip.
                sysmenu = frm.ContextMenuStrip
                If sysmenu Is Nothing Then
                    sysmenu = New ContextMenuStrip
                    If sysmenu.ImageScalingSize.Height <> contextMenuStripImageMinSize Then
                        sysmenu.ImageScalingSize = New Size(contextMenuStripImageMinSize, contextMenuStripImageMinSize)
                    End If
                    frm.ContextMenuStrip = sysmenu
                End If
            End If

            sysmenu.Text = "System"
            sysmenu.Name = "System"
            ' Tag is overwritten on each call, so the strip records the sender of the latest call,
            ' even when the early return below follows.
            sysmenu.Tag = sender
            ' Login is added on every build path, so its presence marks a menu already built; this
            ' return also skips all the rights checks below, so rights changes must go through
            ' lockSysMenu.
            If sysmenu.Items.ContainsKey("Login") Then
                Exit Function
            End If
            ' Because this comes after the Login check, the Opening handler is attached only on a
            ' run that goes on to build the menu, not on every call.
            AddHandler sysmenu.Opening, AddressOf sysMenu_Opening

            ' Scan TPY, Set StartUp, PLC-Error, PLC-Hand and WatchList exist only outside the
            ' office version; the other entries are added in both.
            If office = False Then  ' nicht Office-Version
                ' Scan TPY---------------------------------------------------------------------------------------------
                searchName = "Scan TPY"
                ' Find matches the item Name, not its Text, and with True it also searches nested
                ' drop-downs: each item is named with its search key.
                searchItem = sysmenu.Items.Find(searchName, True)
                ' Found-or-add: a new item gets Text and Name equal to searchName so the next Find
                ' matches it; a found item is reused so its rights can still be set.
                If searchItem.Count = 0 Then
                    ' Items.Add with a string on a ContextMenuStrip creates a ToolStripMenuItem,
                    ' which mnu_Click relies on when it casts the sender.
                    sysitem = sysmenu.Items.Add(searchName)
                    newTag = New clsMenuTag
                    newTag.menuId = clsMenuTag.SystemMenuID.ScanTpy
                    ' The icon id and size stay on the tag and are passed to getImageDef; entries
                    ' here use 32, while Print, its sub-items, ShutDown and About use 48.
                    newTag.ImageBaseID = DefIconNames.Scan_Picture_export_Symbol_48
                    newTag.ImageIconSize = 32
                    sysitem.Tag = newTag
                    sysitem.Name = searchName
                    ' If the image cannot be loaded the error is dropped and the item is still
                    ' added and wired, just without an icon.
                    Try
                        sysitem.Image = getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)
                    Catch ex As Exception
                    End Try
                    ' Every entry except Print shares mnu_Click, so the menuId in its tag is what
                    ' tells the entries apart.
                    AddHandler sysitem.Click, AddressOf mnu_Click
                Else    ' Item gefunden 
                    sysitem = searchItem(0)
                End If
                ' Berechtigung für ScanTpy
                If (cUser.currentMember And 1) > 0 Then
                    ' Only bit 0 counts: currentMember 5 (binary 101) And 1 gives 1 and shows the
                    ' item; 4 And 1 gives 0 and hides and disables it. Showing it does not set
                    ' Enabled back to True.
                    sysitem.Visible = True
                Else
                    sysitem.Visible = False
                    sysitem.Enabled = False
                End If
                ' Ende Scan TPY-----------------------------------------------------------------------------------
                ' Set StartUp----------------------------------------------------------------------------------
                If cStartUp IsNot Nothing Then
                    ' Set StartUp has no icon and exists only when cStartUp is set; if cStartUp is
                    ' Nothing, the item is neither added nor touched.
                    searchName = "Set StartUp"
                    searchItem = sysmenu.Items.Find(searchName, True)
                    If searchItem.Count = 0 Then
                        sysitem = sysmenu.Items.Add(searchName)
                        newTag = New clsMenuTag
                        newTag.menuId = clsMenuTag.SystemMenuID.StartUp
                        sysitem.Tag = newTag
                        sysitem.Name = searchName
                        AddHandler sysitem.Click, AddressOf mnu_Click
                    Else    ' Item gefunden 
                        sysitem = searchItem(0)
                    End If
                    ' Berechtigung für Set StartUp
                    If (cUser.currentMember And 1) > 0 Then
                        sysitem.Visible = True
                    Else
                        sysitem.Visible = False
                        sysitem.Enabled = False
                    End If
                End If
                ' Error ON OFF ----------------------------------------------------------------------------------------
                If flagSPSFehlerOnOff > 0 Then              ' Fehlerparametersatz on/off
                    ' PLC-Error exists only while flagSPSFehlerOnOff is positive; a found item
                    ' gets no rights check or update, so the Find result is used only to avoid a
                    ' duplicate.
                    searchName = "PLC-Error"
                    searchItem = sysmenu.Items.Find(searchName, True)
                    If searchItem.Count = 0 Then
                        sysitem = sysmenu.Items.Add(searchName)
                        newTag = New clsMenuTag
                        newTag.menuId = clsMenuTag.SystemMenuID.PLCError
                        newTag.ImageBaseID = DefIconNames.konstruktion_Worker_Construction_icon2_40
                        newTag.ImageIconSize = 32
                        sysitem.Tag = newTag
                        sysitem.Name = searchName
                        Try
                            sysitem.Image = getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)
                        Catch ex As Exception
                        End Try
                        AddHandler sysitem.Click, AddressOf mnu_Click
                    End If
                End If
                ' Ende----------------------------------------------------------------------------------------
                ' Hand-Setup ON OFF ----------------------------------------------------------------------------------------
                If flagSPSHandOnOff > 0 Then              ' Hand-Setup on/off
                    ' Same pattern as PLC-Error, gated by flagSPSHandOnOff, with no rights check
                    ' on the item.
                    searchName = "PLC-Hand"
                    searchItem = sysmenu.Items.Find(searchName, True)
                    If searchItem.Count = 0 Then
                        sysitem = sysmenu.Items.Add(searchName)
                        newTag = New clsMenuTag
                        newTag.menuId = clsMenuTag.SystemMenuID.PLCHand
                        newTag.ImageBaseID = DefIconNames.Step_into_icon
                        newTag.ImageIconSize = 32
                        sysitem.Tag = newTag
                        sysitem.Name = searchName
                        Try
                            sysitem.Image = getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)
                        Catch ex As Exception
                        End Try
                        AddHandler sysitem.Click, AddressOf mnu_Click
                    End If
                End If
                ' Ende----------------------------------------------------------------------------------------
            End If
            ' Login-----------------------------------------------------------------------------------------------
            searchName = "Login"
            ' Login is added for every user with no rights check. Since its presence ends later
            ' calls at the early return, entries after this point are created only in the run that
            ' first adds Login.
            searchItem = sysmenu.Items.Find(searchName, True)
            If searchItem.Count = 0 Then
                sysitem = sysmenu.Items.Add(searchName)
                newTag = New clsMenuTag
                newTag.menuId = clsMenuTag.SystemMenuID.Login
                newTag.ImageBaseID = DefIconNames.Users_Male_Light_icon
                newTag.ImageIconSize = 32
                sysitem.Tag = newTag
                ' This Name must stay equal to the key tested by ContainsKey at the top, or the
                ' early return never fires and each call runs the whole build again.
                sysitem.Name = "Login"
                Try
                    sysitem.Image = getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)
                Catch ex As Exception
                End Try
                AddHandler sysitem.Click, AddressOf mnu_Click
            End If
            ' Ende----------------------------------------------------------------------------------------
            ' Language-----------------------------------------------------------------------------------
            searchName = "Language"
            ' Language and Logdatei below get no rights check and stay visible for every user.
            searchItem = sysmenu.Items.Find(searchName, True)
            If searchItem.Count = 0 Then
                sysitem = sysmenu.Items.Add(searchName)
                newTag = New clsMenuTag
                newTag.menuId = clsMenuTag.SystemMenuID.Language
                newTag.ImageBaseID = DefIconNames.foreign_language_icon
                newTag.ImageIconSize = 32
                sysitem.Tag = newTag
                sysitem.Name = searchName
                Try
                    sysitem.Image = getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)
                Catch ex As Exception
                End Try
                AddHandler sysitem.Click, AddressOf mnu_Click
            End If
            ' Logdatei-----------------------------------------------------------------------------------
            searchName = "Logdatei"
            searchItem = sysmenu.Items.Find(searchName, True)
            If searchItem.Count = 0 Then
                sysitem = sysmenu.Items.Add(searchName)
                newTag = New clsMenuTag
                newTag.menuId = clsMenuTag.SystemMenuID.Logdatei
                newTag.ImageBaseID = DefIconNames.Financial_Files_icon
                newTag.ImageIconSize = 32
                sysitem.Tag = newTag
                sysitem.Name = searchName
                Try
                    sysitem.Image = getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)
                Catch ex As Exception
                End Try
                AddHandler sysitem.Click, AddressOf mnu_Click
            End If
            ' Ende----------------------------------------------------------------------------------------
            If office = False Then  ' nicht Office-Version
                ' Watch-----------------------------------------------------------------------------------------------
                searchName = "WatchList"
                ' WatchList is the second office-gated block; like PLC-Error, a found item is not
                ' updated.
                searchItem = sysmenu.Items.Find(searchName, True)
                If searchItem.Count = 0 Then
                    sysitem = sysmenu.Items.Add(searchName)
                    newTag = New clsMenuTag
                    newTag.menuId = clsMenuTag.SystemMenuID.Watch
                    newTag.ImageBaseID = DefIconNames.searchtoolbar_icon
                    newTag.ImageIconSize = 32
                    sysitem.Tag = newTag
                    sysitem.Name = searchName
                    Try
                        sysitem.Image = getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)
                    Catch ex As Exception
                    End Try
                    AddHandler sysitem.Click, AddressOf mnu_Click
                End If
                ' Ende----------------------------------------------------------------------------------------
            End If
            ' Edit Form Res------------------------------------------------------------------------------------
            searchName = "Resource"
            ' Resource, Favorites, Edit Tooltips On/Off and UserList follow the found-or-add
            ' pattern and are then shown or hidden by bit 0, like Scan TPY.
            searchItem = sysmenu.Items.Find(searchName, True)
            If searchItem.Count = 0 Then
                sysitem = sysmenu.Items.Add(searchName)
                newTag = New clsMenuTag
                newTag.menuId = clsMenuTag.SystemMenuID.EditFormResource
                newTag.ImageBaseID = DefIconNames.resources_icon
                newTag.ImageIconSize = 32
                sysitem.Tag = newTag
                sysitem.Name = searchName
                Try
                    sysitem.Image = getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)
                Catch ex As Exception
                End Try
                AddHandler sysitem.Click, AddressOf mnu_Click
            Else    ' Item gefunden 
                sysitem = searchItem(0)
            End If
            ' Berechtigung für Edit Form Res
            If (cUser.currentMember And 1) > 0 Then
                ' A user without bit 0 gets the item both hidden and disabled; only the final loop
                ' in lockSysMenu enables it again.
                sysitem.Visible = True
            Else
                sysitem.Visible = False
                sysitem.Enabled = False
            End If

            ' Ende----------------------------------------------------------------------------------------
            ' Favorites-----------------------------------------------------------------------------------
            searchName = "Favorites"
            searchItem = sysmenu.Items.Find(searchName, True)
            If searchItem.Count = 0 Then
                sysitem = sysmenu.Items.Add(searchName)
                newTag = New clsMenuTag
                newTag.menuId = clsMenuTag.SystemMenuID.Favorites
                newTag.ImageBaseID = DefIconNames.IconFavorites
                newTag.ImageIconSize = 32
                sysitem.Tag = newTag
                sysitem.Name = searchName
                Try
                    sysitem.Image = getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)
                Catch ex As Exception
                End Try
                AddHandler sysitem.Click, AddressOf mnu_Click
            Else    ' Item gefunden 
                sysitem = searchItem(0)
            End If
            ' Berechtigung für Favorites
            If (cUser.currentMember And 1) > 0 Then
                sysitem.Visible = True
            Else
                sysitem.Visible = False
                sysitem.Enabled = False
            End If
            ' Ende----------------------------------------------------------------------------------------
            ' EditToolTipsOnOff-----------------------------------------------------------------------------------
            searchName = "Edit Tooltips On/Off"
            ' The tooltip item is kept in menuHelpOnOff on the line after the Else branch, whether
            ' it was just created or found.
            searchItem = sysmenu.Items.Find(searchName, True)
            If searchItem.Count = 0 Then
                sysitem = sysmenu.Items.Add(searchName)
                newTag = New clsMenuTag
                newTag.menuId = clsMenuTag.SystemMenuID.EditTooltipsOnOff
                newTag.ImageBaseID = DefIconNames.properties_icon
                newTag.ImageIconSize = 32
                sysitem.Tag = newTag
                sysitem.Name = searchName
                Try
                    sysitem.Image = getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)
                Catch ex As Exception
                End Try
                AddHandler sysitem.Click, AddressOf mnu_Click
            Else    ' Item gefunden 
                sysitem = searchItem(0)
            End If
            ' Berechtigung für Help ON/OFF
            menuHelpOnOff = sysitem
            ' menuHelpOnOff now points at this strip's item, so on a later call with another form
            ' it is replaced by that form's item.
            If (cUser.currentMember And 1) > 0 Then
                sysitem.Visible = True
            Else
                sysitem.Visible = False
                sysitem.Enabled = False
            End If
            ' Ende----------------------------------------------------------------------------------------
            ' UserList------------------------------------------------------------------------------------
            searchName = "UserList"
            searchItem = sysmenu.Items.Find(searchName, True)
            If searchItem.Count = 0 Then
                sysitem = sysmenu.Items.Add(searchName)
                newTag = New clsMenuTag
                newTag.menuId = clsMenuTag.SystemMenuID.UserList
                newTag.ImageBaseID = DefIconNames.User_group3_icon
                newTag.ImageIconSize = 32
                sysitem.Tag = newTag
                sysitem.Name = searchName
                Try
                    sysitem.Image = getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)
                Catch ex As Exception
                End Try
                AddHandler sysitem.Click, AddressOf mnu_Click
            Else    ' Item gefunden 
                sysitem = searchItem(0)
            End If
            ' Berechtigung für UserList
            If (cUser.currentMember And 1) > 0 Then
                sysitem.Visible = True
            Else
                sysitem.Visible = False
                sysitem.Enabled = False
            End If
            ' Ende----------------------------------------------------------------------------------------
            ' Move Column On/Off-----------------------------------------------------------------------------------
            If flagAllowColMove = True Then
                ' Move Column exists only when flagAllowColMove is True; a menu built while it was
                ' False has no such item, and lockSysMenu then finds nothing to change.
                searchName = "Move Column On/Off"
                searchItem = sysmenu.Items.Find(searchName, True)
                If searchItem.Count = 0 Then
                    sysitem = sysmenu.Items.Add(searchName)
                    newTag = New clsMenuTag
                    newTag.menuId = clsMenuTag.SystemMenuID.MoveColumnOnOff
                    sysitem.Tag = newTag
                    sysitem.Name = searchName
                    AddHandler sysitem.Click, AddressOf mnu_Click
                Else    ' Item gefunden 
                    sysitem = searchItem(0)
                End If
                ' The icon shows the current on/off state and is set for new and found items
                ' alike, unlike the other entries whose icons are set only on creation.
                Try
                    If flagAllowColMoveOnOff = True Then
                        ' Here getImageDef gets an image name and an empty string instead of an
                        ' icon id and a size.
                        sysitem.Image = getImageDef("checked", "")
                    Else
                        sysitem.Image = getImageDef("unchecked", "")
                    End If
                Catch ex As Exception
                End Try
                ' Berechtigung für MoveCol On/OFF
                If (cUser.currentMember And 1) > 0 Then
                    sysitem.Visible = True
                Else
                    sysitem.Visible = False
                    sysitem.Enabled = False
                End If
            End If
            ' Ende----------------------------------------------------------------------------------------
            ' Print-----------------------------------------------------------------------------------
            searchName = "Print"
            ' The drop-down below is built only when Print is new, so its three sub-items are
            ' never added twice.
            searchItem = sysmenu.Items.Find(searchName, True)
            If searchItem.Count = 0 Then
                sysitem = sysmenu.Items.Add(searchName)
                newTag = New clsMenuTag
                newTag.menuId = clsMenuTag.SystemMenuID.Print
                newTag.ImageBaseID = DefIconNames.black_printing_icon
                newTag.ImageIconSize = 48
                sysitem.Tag = newTag
                sysitem.Name = searchName
                Try
                    sysitem.Image = getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)
                Catch ex As Exception
                End Try
                ' Print has its own handlers: clicking it runs mnuPrint_Click, and hovering fills
                ' the drop-down through mnuPrint_MouseEnter.
                AddHandler sysitem.Click, AddressOf mnuPrint_Click
                AddHandler sysitem.MouseEnter, AddressOf mnuPrint_MouseEnter
                Try
                    ' Assigning the ToolStripItem to a ToolStripMenuItem variable is an implicit
                    ' cast; if it fails, the outer Try skips all three sub-items and Print stays
                    ' without a drop-down.
                    Dim printItem As ToolStripMenuItem
                    printItem = sysitem
                    ' Print Form
                    searchName = "PrintForm"
                    ' Order matters: PrintForm is index 0, PrintGrid1 index 1 and PrintGrid2 index
                    ' 2, and mnuPrint_MouseEnter addresses them only by these indexes.
                    sysitem = printItem.DropDown.Items.Add(searchName)
                    newTag = New clsMenuTag
                    newTag.menuId = clsMenuTag.SystemMenuID.PrintForm
                    newTag.ImageBaseID = DefIconNames.black_printing_icon
                    newTag.ImageIconSize = 48
                    sysitem.Tag = newTag
                    sysitem.Name = searchName
                    Try
                        sysitem.Image = getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)
                    Catch ex As Exception
                    End Try
                    AddHandler sysitem.Click, AddressOf mnu_Click
                    ' Print Grid 1
                    searchName = "PrintGrid1"
                    ' The Text set here is only a first label; mnuPrint_MouseEnter replaces it
                    ' with the key of the first grid when one exists.
                    sysitem = printItem.DropDown.Items.Add(searchName)
                    newTag = New clsMenuTag
                    newTag.menuId = clsMenuTag.SystemMenuID.PrintGrid1
                    newTag.ImageBaseID = DefIconNames.black_printing_icon
                    newTag.ImageIconSize = 48
                    sysitem.Tag = newTag
                    sysitem.Name = searchName
                    Try
                        sysitem.Image = getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)
                    Catch ex As Exception
                    End Try
                    AddHandler sysitem.Click, AddressOf mnu_Click
                    ' Print Grid 2
                    searchName = "PrintGrid2"
                    ' There are only two grid slots; a form with more grid resources still offers
                    ' only the first two for printing.
                    sysitem = printItem.DropDown.Items.Add(searchName)
                    newTag = New clsMenuTag
                    newTag.menuId = clsMenuTag.SystemMenuID.PrintGrid2
                    newTag.ImageBaseID = DefIconNames.black_printing_icon
                    newTag.ImageIconSize = 48
                    sysitem.Tag = newTag
                    sysitem.Name = searchName
                    Try
                        sysitem.Image = getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)
                    Catch ex As Exception
                    End Try
                    AddHandler sysitem.Click, AddressOf mnu_Click
                Catch ex As Exception
                End Try
            End If
            ' Ende----------------------------------------------------------------------------------------
            ' shutDown------------------------------------------------------------------------------------
            searchName = "ShutDown"
            ' ShutDown and About get no rights check and are the last two entries, so they appear
            ' at the bottom of the strip.
            searchItem = sysmenu.Items.Find(searchName, True)
            If searchItem.Count = 0 Then
                sysitem = sysmenu.Items.Add(searchName)
                newTag = New clsMenuTag
                newTag.menuId = clsMenuTag.SystemMenuID.ShutDown
                newTag.ImageBaseID = DefIconNames.Shutdown_48x48_icon
                newTag.ImageIconSize = 48
                sysitem.Tag = newTag
                sysitem.Name = searchName
                Try
                    sysitem.Image = getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)
                Catch ex As Exception
                End Try
                AddHandler sysitem.Click, AddressOf mnu_Click
            End If
            ' Ende---------------------------------------------------------------------------------
            ' about---------------------------------------------------------------------------------
            searchName = "About"
            ' About is the final entry added; the order in which entries are added here is the
            ' order in which the strip shows them.
            searchItem = sysmenu.Items.Find(searchName, True)
            If searchItem.Count = 0 Then
                sysitem = sysmenu.Items.Add(searchName)
                newTag = New clsMenuTag
                newTag.menuId = clsMenuTag.SystemMenuID.About
                newTag.ImageBaseID = DefIconNames.job_details_icon
                newTag.ImageIconSize = 48
                sysitem.Tag = newTag
                sysitem.Name = searchName
                Try
                    sysitem.Image = getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)
                Catch ex As Exception
                End Try
                AddHandler sysitem.Click, AddressOf mnu_Click
            End If
            ' Ende-----------------------------------------------------------------------------------
        Catch ex As Exception
            ' Any other error is shown through cLog.msgBoxComm; entries added before the failure
            ' stay in the strip.
            cLog.msgBoxComm(ex, True)
        End Try

    End Function
    ''' <summary>
    ''' Finds the strip without creating one and passes it to the one-parameter overload; with
    ''' withoutSystemMenu set, it uses whatever the sysmenu field already holds.
    ''' </summary>
    Private Function lockSysMenu(ByVal sender As Object, ByVal frm As Form, ByVal refresh As Boolean) As Integer
        ' Systemmenu anzeigen
        lockSysMenu = 1    ' erfolgreicher Durchlauf
        Try
            If cUser Is Nothing Then Exit Function
            If frm Is Nothing Then Exit Function
        Catch ex As Exception
        End Try
        Try
            ' This writes the class field, so after the call sysmenu points at this form's strip,
            ' the same as after addSysMenu.
            If withoutSystemMenu = False Then
                sysmenu = frm.ContextMenuStrip
            End If
            ' A form whose menu addSysMenu never built has no strip, so there is nothing to lock
            ' and the call returns 1.
            If sysmenu Is Nothing Then Exit Function
            ' The ContextMenuStrip argument selects the overload below, whose parameter, not the
            ' field, is the strip it changes.
            lockSysMenu(sysmenu)
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
    End Function
    ''' <summary>
    ''' Sets Visible and Enabled from bit 0 of currentMember for Scan TPY, Set StartUp, Resource,
    ''' Favorites, UserList, Move Column and Edit Tooltips.
    ''' The parameter hides the sysmenu field.
    ''' </summary>
    Private Function lockSysMenu(ByVal sysmenu As ContextMenuStrip) As Integer
        ' Systemmenu anzeigen
        lockSysMenu = 1    ' erfolgreicher Durchlauf
        Dim sysitem As ToolStripItem    ' SystemMenüItem
        Dim searchName As String
        Dim searchItem() As ToolStripItem ' ToolStrip nach dem Search Item
        ' Unlike addSysMenu, a failure in these first checks returns at once instead of going on.
        Try
            If cUser Is Nothing Then Exit Function
            If sysmenu Is Nothing Then Exit Function
        Catch ex As Exception
            Exit Function
        End Try
        Try
            ' Scan TPY------------------------------------------------------------------------------------
            searchName = "Scan TPY"
            ' These blocks only change Visible on items that already exist; a missing name is
            ' skipped and nothing is added.
            searchItem = sysmenu.Items.Find(searchName, True)
            ' Only the first match is used here; the loop at the end applies the same rule to
            ' every match.
            If searchItem.Count > 0 Then
                sysitem = searchItem(0)
                ' Berechtigung für Scan TPY
                If (cUser.currentMember And 1) > 0 Then
                    sysitem.Visible = True
                Else
                    sysitem.Visible = False
                End If
            End If
            ' Ende----------------------------------------------------------------------------------------
            ' Edit Form Res------------------------------------------------------------------------------------
            searchName = "Resource"
            ' Same test as for Scan TPY; Enabled is left unchanged in these blocks and is set by
            ' the loop below.
            searchItem = sysmenu.Items.Find(searchName, True)
            If searchItem.Count > 0 Then
                sysitem = searchItem(0)
                ' Berechtigung für Edit Form Res
                If (cUser.currentMember And 1) > 0 Then
                    sysitem.Visible = True
                Else
                    sysitem.Visible = False
                End If
            End If
            ' Ende----------------------------------------------------------------------------------------
            ' UserList------------------------------------------------------------------------------------
            searchName = "UserList"
            searchItem = sysmenu.Items.Find(searchName, True)
            If searchItem.Count > 0 Then
                sysitem = searchItem(0)
                ' Berechtigung für UserMenu
                If (cUser.currentMember And 1) > 0 Then
                    sysitem.Visible = True
                Else
                    sysitem.Visible = False
                End If
            End If
            ' Ende----------------------------------------------------------------------------------------
            ' Move Column On/Off-----------------------------------------------------------------------------------
            searchName = "Move Column On/Off"
            searchItem = sysmenu.Items.Find(searchName, True)
            If searchItem.Count > 0 Then
                sysitem = searchItem(0)
                ' Berechtigung für MoveCol On/OFF
                If (cUser.currentMember And 1) > 0 Then
                    sysitem.Visible = True
                Else
                    sysitem.Visible = False
                End If
            End If
            ' Edit Tooltips On/Off-----------------------------------------------------------------------------------
            searchName = "Edit Tooltips On/Off"
            searchItem = sysmenu.Items.Find(searchName, True)
            If searchItem.Count > 0 Then
                sysitem = searchItem(0)
                ' Berechtigung für EditToolTips
                If (cUser.currentMember And 1) > 0 Then
                    sysitem.Visible = True
                Else
                    sysitem.Visible = False
                End If
            End If
            ' Ende----------------------------------------------------------------------------------------
            ' addSysMenu hid and disabled these entries for a user without the right; the rights of a
            ' later login reach them here.
            For Each searchName In {"Scan TPY", "Set StartUp", "Resource", "Favorites", "Edit Tooltips On/Off", "UserList", "Move Column On/Off"}
                ' The loop covers Set StartUp and Favorites too, which the blocks above skip; e.g.
                ' currentMember 3 gives 3 And 1 = 1, so both properties become True, while 2 gives
                ' 0, so both become False.
                For Each sysitem In sysmenu.Items.Find(searchName, True)
                    ' Visible here always agrees with the blocks above, so running them first
                    ' changes nothing in the final state.
                    sysitem.Visible = (cUser.currentMember And 1) > 0
                    sysitem.Enabled = (cUser.currentMember And 1) > 0
                Next
            Next
        Catch ex As Exception
            ' Errors are reported and the function still returns 1; items changed before the error
            ' keep their new state.
            cLog.msgBoxComm(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Besides the Handles clause, addSysMenu attaches this handler to each entry except Print, so
    ''' all of them end up here.
    ''' </summary>
    Private Sub mnu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu.Click
        Try
            ' The cast needs a ToolStripMenuItem; if it fails, or callSysMenuItemClicked throws,
            ' the error is dropped and the click does nothing visible.
            Dim menuitem As ToolStripMenuItem = sender
            ' The item passed on still carries the clsMenuTag set in addSysMenu, whose menuId
            ' tells the entries apart.
            callSysMenuItemClicked(menuitem)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the Print drop-down labels on every hover, so they follow the current
    ''' internalResName and dicGridRes; it assumes the three sub-items addSysMenu adds at indexes 0
    ''' to 2.
    ''' </summary>
    Private Sub mnuPrint_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        ' Form und Grid laden in die Drop-Down-Liste abhängig von der Menu Berechtigung
        Try
            Dim menuitem As ToolStripMenuItem = sender
            ' The form entry takes the Print item's own Visible state, which is True while it can
            ' be hovered.
            menuitem.DropDown.Items(0).Visible = menuitem.Visible
            ' Both grid entries are hidden first and shown again only for grids that exist, so a
            ' count that has shrunk since the last hover leaves no stale label.
            menuitem.DropDown.Items(1).Visible = False
            menuitem.DropDown.Items(2).Visible = False
            menuitem.DropDown.Items(0).Text = "Form (" & internalResName & ")"
            Try
                Dim valMenuTag As KeyValuePair(Of String, clsGridRes)
                ' ElementAt follows the dictionary's enumeration order: with one grid resource
                ' only Form and Grid 1 show, and with three the third is never offered.
                If dicGridRes.Count > 0 Then
                    valMenuTag = dicGridRes.ElementAt(0)
                    menuitem.DropDown.Items(1).Visible = True
                    menuitem.DropDown.Items(1).Text = "Grid (" & valMenuTag.Key & ")"
                End If
                ' The inner Try drops errors in the grid part, so the form entry keeps its label
                ' even if this part fails.
                If dicGridRes.Count > 1 Then
                    valMenuTag = dicGridRes.ElementAt(1)
                    menuitem.DropDown.Items(2).Visible = True
                    menuitem.DropDown.Items(2).Text = "Grid (" & valMenuTag.Key & ")"
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Clicking Print itself runs no action here; printing is reached through the sub-items, which
    ''' are wired to mnu_Click.
    ''' </summary>
    Private Sub mnuPrint_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

End Class
